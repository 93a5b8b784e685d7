' Sets up the main design window for a printing tool. The form keeps fixed-size arrays of image,
' rich-text and barcode boxes beside their counts, loads department rows from an Access database
' into a toolbar combo box, and sizes the drawing picture box to the primary screen. Load fills
' the department list and its parallel index array before choosing the first department and
' template. Activation redraws only while allowEvents is set. md5sum turns a file's MD5 hash into
' hex text, and closing asks for confirmation while ismodified is true.
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Security.Cryptography

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private HWMarginLeft As Single
    Private HWMarginTop As Single
    Private sFileName As String = ""
    Private ptbox1 As Point
    Private ptbox2 As Point
    Private dlgCalib As New clsdlgCalib
    ''' <summary>
    ''' An upper bound of 60 gives this array 61 slots, and rtfs below has 101. The Cnt fields
    ''' beside them are counts, and Load resets rtfCnt to zero.
    ''' </summary>
    Private imgBoxs(60) As imgbox
    Private rtfs(100) As rtfBox
    Private rtfCnt As Integer
    Private imgCnt As Integer
    Private bcodes(60) As bcode
    Private bcCnt As Integer
    Private img As Image
    Private dxcal As Single = 0
    Private dycal As Single = 0
    Public flagCalibrate As Boolean = False
    Private flagPrntPreview As Boolean = False
    Private clrEdit As Color
    Dim scalefactor As Single
    Dim strfn As String
    Dim imgpath As String
    Dim dsdepts As DataSet
    ''' <summary>
    ''' Load writes one entry per department row at that row's position, so entry k is the indx
    ''' value of combo item k. Index 0 to 500 gives room for 501 rows.
    ''' </summary>
    Dim deptindx(500) As Integer
    Dim grsign As Graphics
    Dim dsproducts As DataSet
    Dim dsSrch As DataSet
    Dim ismodified As Boolean
    Dim productindex As Integer
    Dim isignCol As Short
    Dim isignRow As Short
    Dim grText As Graphics
    Dim grForm As Graphics
    Dim pgSett As New PageSettings
    Dim prntSett As New PrinterSettings
    Dim allowEvents As Boolean
    Private pbo_Width As Integer
    Private pbo_Height As Integer
    Dim txtEdit As Integer
    Dim imgEdit As Integer
    Dim imgEditChk As Integer
    Dim bcEdit As Integer
    Dim bcEditChk As Integer
    Dim rtfEdit As Integer
    Dim rtfEditChk As Integer
    Dim _effectiveDpi As Single
    Dim grpb As Graphics
    Dim selectcolor As Color
    Dim libBarCode As New BarcodeLib.Barcode
    Private x1tmpRTF As Integer
    Private y1tmpRTF As Integer
    Private x2tmpRTF As Integer
    Private y2tmpRTF As Integer
    Private x1tmpBC As Integer
    Private y1tmpBC As Integer
    Private x2tmpBC As Integer
    Private y2tmpBC As Integer
    Private x1tmpImage As Integer
    Private y1tmpImage As Integer
    Private x2tmpImage As Integer
    Private y2tmpImage As Integer

    Private components As System.ComponentModel.IContainer
    Friend WithEvents tscbTemplates As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tscbDepts As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbtnImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnEditImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnMoveImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnEraseImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnAbout As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnImport As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator28 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator29 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator30 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator31 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator33 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator32 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents stlblDebug As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents RefreshPreviewBox As System.Windows.Forms.PictureBox
    Friend WithEvents tsbtnPrefs As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator

    Private nearestDist As Single
    Private itemDist As Single

    ''' <summary>
    ''' Auto lets the runtime choose the ANSI or Unicode entry point of the shell call.
    ''' </summary>
    Public Declare Auto Function ShellExecute Lib "shell32.dll" Alias "ShellExecute" (ByVal hwnd As Integer, ByVal lpOp As String, ByVal fname As String, ByVal pparams As String, ByVal lpDir As String, ByVal ishowCmd As Integer) As Integer

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
#Region " get md5 of file "
    ''' <summary>
    ''' Returns the hash as uppercase hex, two characters per byte, so MD5's 16 bytes always give 32
    ''' characters. A missing or locked file makes the FileStream constructor throw before any
    ''' hashing takes place.
    ''' </summary>
    Public Function md5sum(ByVal fn As String) As String
        Dim hash() As Byte

        ' ComputeHash reads the stream to its end, and the Hash property then holds that result.
        ' The file is closed and the hash object disposed even when reading fails.
        Using md5obj As New MD5CryptoServiceProvider, fsIn As New FileStream(fn, FileMode.Open, _
                                FileAccess.Read, FileShare.Read, 8192)
            md5obj.ComputeHash(fsIn)
            hash = md5obj.Hash
        End Using

        ' The X2 format pads each byte to two digits: byte 10 becomes "0A" and byte 255 becomes
        ' "FF". Without the padding, values could not be split back into bytes.
        Dim sb As New StringBuilder
        Dim b As Byte
        For Each b In hash
            sb.Append(String.Format("{0:X2}", b))
        Next
        Return sb.ToString()

    End Function

#End Region
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' ScreenUpdate runs on every activation, but only once allowEvents has been set. This
        ' keeps redraws out of the window before the form's state is ready.
        If allowEvents Then
            ScreenUpdate()
        End If
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing goes ahead without a prompt when nothing is modified, or when the user answers
        ' Yes. Only a No answer cancels it.
        If ismodified Then
            If MsgBox("Warning: your work is not saved. Exit anyway?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub frmMain_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' The help file is looked up in the application's startup folder, so it must be installed
        ' next to the executable.
        Help.ShowHelp(Me, Application.StartupPath & "\ezprint.chm")
    End Sub

    Private Sub frmMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Escape hides the tbtest box.
        If e.KeyChar = ChrW(Keys.Escape) Then
            tbtest.Visible = False
        End If
        ' The comparison is case-sensitive, so only a lowercase p shows picbox1's right edge in a
        ' message box.
        If e.KeyChar = "p" Then
            MsgBox(CStr(picbox1.Right))
        End If
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Routes Debug output to the console, and AutoFlush writes each message at once rather
        ' than holding it in a buffer.
        Debug.Listeners.Add(New TextWriterTraceListener(Console.Out))
        Debug.AutoFlush = True
        ' User painting, combined with all-painting-in-WM_PAINT and double buffering, draws the
        ' form off-screen first, which cuts flicker during redraws.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        stlblStatus.Text = ""
        ' SaveSetting stores the startup path in the per-user VB program settings under the
        ' product name, section Main, key Path.
        SaveSetting(Application.ProductName, "Main", "Path", Application.StartupPath)
        sfDlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\ezprint"
        ' Creates the default save folder under My Documents when it is absent, so the save dialog
        ' never opens on a missing directory.
        If Not My.Computer.FileSystem.DirectoryExists(sfDlg.InitialDirectory) Then
            MkDir(sfDlg.InitialDirectory)
        End If
        clrEdit = Color.Black
        rtfCnt = 0
        imgpath = Application.StartupPath & "\bgimages"
        strfn = Application.StartupPath & "\ezprint.mdb"
        ' The department data set must hold a "departments" table with deptname and indx columns.
        ' The loop below reads both columns for every row.
        dsdepts = FetchDeptData(strfn)

        ' Combo item k and deptindx(k) are filled together, so a selected index can be turned into
        ' a department indx value.
        For k = 0 To dsdepts.Tables("departments").Rows.Count - 1
            tscbDepts.Items.Add(dsdepts.Tables("departments").Rows(k).Item("deptname"))
            deptindx(k) = CInt(dsdepts.Tables("departments").Rows(k).Item("indx"))
        Next
        Me.Left = 0
        Me.Top = 0
        Me.Size = Screen.PrimaryScreen.WorkingArea.Size
        ' The picture box sits 30 pixels right of the vertical toolbar and is 60 pixels narrower
        ' than the space left. For example, a 1280-wide form with a 40-wide toolbar gives Left 70
        ' and Width 1180.
        picbox1.Left = VerticalToolStrip.Width + 30
        picbox1.Top = 45
        picbox1.Width = Me.Width - VerticalToolStrip.Width - 60
        picbox1.Height = Me.Height - (HorizontalToolStrip.Height + StatusBar.Height) - 60
        ' Stores the initial picture box size so it can be used later, after other code resizes
        ' the box.
        pbo_Height = picbox1.Height
        pbo_Width = picbox1.Width
        picbox1.BackgroundImageLayout = ImageLayout.Center
        tscbDepts.Focus()
        tscbDepts.Select()
        ' Places the preview box 30 pixels above the bottom of the vertical toolbar, with the
        ' signature label 10 pixels above the preview.
        LabelPreviewBox.Top = VerticalToolStrip.Bottom - LabelPreviewBox.Height - 30
        lblSign.Top = LabelPreviewBox.Top - lblSign.Height - 10
        ' These Graphics objects are created once and kept in fields, so they stay tied to the
        ' controls they were made from.
        grsign = LabelPreviewBox.CreateGraphics
        grForm = Me.CreateGraphics
        ' With Inch page units, coordinates drawn through grForm are read as inches instead of
        ' pixels.
        grForm.PageUnit = GraphicsUnit.Inch

        grpb = picbox1.CreateGraphics

        ' Setting SelectedIndex to 0 needs at least one item in each combo box, or it throws. An
        ' empty departments table or template list would stop Load here.
        tscbDepts.SelectedIndex = 0
        tscbTemplates.SelectedIndex = 0

    End Sub

End Class
