''' <summary>
''' Makes the picture of one barcode: value, encoding, size in inches at a resolution, rotation,
''' alignment and an optional label. OK encodes the value; a value the encoding cannot take is
''' refused with the reason and the dialog stays open.
''' </summary>
Public Class dlgMkBarCode
    Inherits System.Windows.Forms.Form

    ''' <summary>The barcode that made img, read by frmMain on OK.</summary>
    Public barc As BarcodeLib.Barcode
    ''' <summary>The picture, nudWidth x nudDPI by nudHeight x nudDPI pixels.</summary>
    Public img As Image

    Friend WithEvents tbValue As New TextBox
    Friend WithEvents cbEncoding As New ComboBox
    Friend WithEvents nudWidth As New NumericUpDown
    Friend WithEvents nudHeight As New NumericUpDown
    Friend WithEvents nudDPI As New NumericUpDown
    Friend WithEvents cbRotate As New ComboBox
    Friend WithEvents cbAlign As New ComboBox
    Friend WithEvents chkLabel As New CheckBox
    Friend WithEvents cbLabelLocation As New ComboBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Dim grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True}
        Dim rows() As Control = {tbValue, cbEncoding, nudWidth, nudHeight, nudDPI, cbRotate, cbAlign, chkLabel, cbLabelLocation}
        Dim captions() As String = {"Value", "Encoding", "Width (in)", "Height (in)", "DPI", "Rotate", "Align", "Label", "Label location"}
        For i As Integer = 0 To rows.Length - 1
            grid.Controls.Add(New Label With {.Text = captions(i), .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, i)
            rows(i).Width = 220
            grid.Controls.Add(rows(i), 1, i)
        Next
        btnOK.Text = "OK"
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        grid.Controls.Add(btnOK, 0, rows.Length)
        grid.Controls.Add(btnCancel, 1, rows.Length)
        Controls.Add(grid)
        Text = "Barcode"
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        FormBorderStyle = FormBorderStyle.FixedDialog
        AcceptButton = btnOK
        CancelButton = btnCancel

        For Each nud As NumericUpDown In {nudWidth, nudHeight}
            nud.DecimalPlaces = 3
            nud.Increment = 0.1D
            nud.Maximum = 100
        Next
        nudDPI.Minimum = 72
        nudDPI.Maximum = 1200
        nudDPI.Value = 300
        cbEncoding.DropDownStyle = ComboBoxStyle.DropDownList
        cbEncoding.Items.AddRange([Enum].GetNames(GetType(BarcodeLib.TYPE)))
        ' Item n of these lists stands for value n, which frmMain also selects through SelectedValue.
        ' The rotations come two names to a value, so items 2n and 2n+1 stand for rotation n.
        ListNames(cbRotate, GetType(RotateFlipType))
        ListNames(cbAlign, GetType(BarcodeLib.AlignmentPositions))
        ListNames(cbLabelLocation, GetType(BarcodeLib.LabelPositions))
    End Sub

    Private Sub ListNames(ByVal cb As ComboBox, ByVal enumType As Type)
        Dim items As New List(Of KeyValuePair(Of Integer, String))
        For Each name As String In [Enum].GetNames(enumType)
            items.Add(New KeyValuePair(Of Integer, String)(items.Count, name))
        Next
        cb.DropDownStyle = ComboBoxStyle.DropDownList
        cb.DisplayMember = "Value"
        cb.ValueMember = "Key"
        cb.DataSource = items
        cb.BindingContext = New BindingContext
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        barc = New BarcodeLib.Barcode With {
            .Alignment = CType(cbAlign.SelectedIndex, BarcodeLib.AlignmentPositions),
            .IncludeLabel = chkLabel.Checked,
            .LabelPosition = CType(cbLabelLocation.SelectedIndex, BarcodeLib.LabelPositions),
            .RotateFlipType = CType(cbRotate.SelectedIndex \ 2, RotateFlipType),
            .LabelFont = New Font(FontFamily.GenericSansSerif, CSng(10 * nudDPI.Value / 72), FontStyle.Regular, GraphicsUnit.Pixel)}
        Try
            img = barc.Encode(CType(cbEncoding.SelectedIndex, BarcodeLib.TYPE), tbValue.Text,
                              CInt(nudWidth.Value * nudDPI.Value), CInt(nudHeight.Value * nudDPI.Value))
        Catch ex As Exception
            MsgBox("This value cannot be encoded as " & cbEncoding.Text & ": " & ex.Message, MsgBoxStyle.OkOnly, "Barcode")
            Return
        End Try
        DialogResult = DialogResult.OK
    End Sub
End Class
