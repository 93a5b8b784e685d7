Imports System.Reflection

''' <summary>
''' Drives the real frmMain as a user would: its buttons are clicked, mouse events raised on its
''' controls, and each modal window that opens is answered in turn by a timer that ticks inside
''' that window's own message loop.
''' </summary>
Public Module Driver
    Private ReadOnly answers As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private WithEvents poll As Timer
    ''' <summary>The text of every message box answered, in order.</summary>
    Public ReadOnly Messages As New List(Of String)

    Public Function OpenMain() As EZPrint.frmMain
        Messages.Clear()
        Dim f As New EZPrint.frmMain
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>How many answers were given for windows that never opened; the runner fails a test that leaves any.</summary>
    Public Unanswered As Integer

    Public Sub CloseMain(ByVal f As EZPrint.frmMain)
        Unanswered += answers.Count
        answers.Clear()
        SetField(f, "ismodified", False)
        f.Close()
        f.Dispose()
    End Sub

    Public Function Field(ByVal obj As Object, ByVal name As String) As Object
        Return FindField(obj.GetType, name).GetValue(obj)
    End Function

    Public Sub SetField(ByVal obj As Object, ByVal name As String, ByVal value As Object)
        FindField(obj.GetType, name).SetValue(obj, value)
    End Sub

    Private Function FindField(ByVal t As Type, ByVal name As String) As FieldInfo
        Do
            Dim fi As FieldInfo = t.GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
            If fi IsNot Nothing Then Return fi
            t = t.BaseType
        Loop
    End Function

    ''' <summary>Raises a control's own mouse event, as the mouse would.</summary>
    Public Sub Mouse(ByVal c As Control, ByVal evt As String, ByVal x As Integer, ByVal y As Integer)
        Raise(c, evt, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    ''' <summary>Raises an event of a control or tool strip item through its own On... method.</summary>
    Public Sub Raise(ByVal target As Object, ByVal evt As String, ByVal e As EventArgs)
        target.GetType.GetMethod("On" & evt, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {e.GetType}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>Raises a mouse event on the label at (x, y) inches.</summary>
    Public Sub MouseAt(ByVal f As EZPrint.frmMain, ByVal evt As String, ByVal x As Double, ByVal y As Double)
        Dim sf As Single = CSng(Field(f, "scalefactor"))
        Mouse(f.picbox1, evt, CInt(x * sf), CInt(y * sf))
    End Sub

    ''' <summary>Arms a placing tool and drags a region of w x h inches from (1, 0.5) inches on the label.</summary>
    Public Sub Drag(ByVal f As EZPrint.frmMain, ByVal tool As ToolStripButton, ByVal w As Double, ByVal h As Double)
        tool.PerformClick()
        MouseAt(f, "MouseDown", 1, 0.5)
        MouseAt(f, "MouseUp", 1 + w, 0.5 + h)
    End Sub

    ''' <summary>Arms a tool and points just inside the item whose top left corner is at (x, y) inches, so it is highlighted.</summary>
    Public Sub Highlight(ByVal f As EZPrint.frmMain, ByVal tool As ToolStripButton, Optional ByVal x As Double = 1, Optional ByVal y As Double = 0.5)
        tool.PerformClick()
        MouseAt(f, "MouseMove", x + 0.01, y + 0.01)
        Assert.True(f.RefreshPreviewBox.Visible)
    End Sub

    ''' <summary>Moves 12 inches off the label, over it and over the highlight, as a drag off the label does: no item is in range there, and the highlight stays.</summary>
    Public Sub MoveFarOff(ByVal f As EZPrint.frmMain)
        MouseAt(f, "MouseMove", 12, 12)
        Dim far As Integer = CInt(12 * CSng(Field(f, "scalefactor")))
        Mouse(f.RefreshPreviewBox, "MouseMove", far, far)
        Assert.True(f.RefreshPreviewBox.Visible)
    End Sub

    ''' <summary>Answers the next window of type T that opens.</summary>
    Public Sub Answer(Of T As Form)(ByVal act As Action(Of T), Optional ByVal ready As Func(Of T, Boolean) = Nothing)
        Enqueue(Function(f) TypeOf f Is T AndAlso (ready Is Nothing OrElse ready(CType(f, T))), Sub(f) act(CType(f, T)))
    End Sub

    ''' <summary>Answers the next message box with the button of that caption, and keeps its text.</summary>
    Public Sub AnswerMsg(ByVal button As String, Optional ByVal echo As Boolean = False)
        Enqueue(Function(f) f.GetType.Name = "MessageBoxForm",
                Sub(f)
                    Messages.Add(CStr(Field(f, "msgbox_text")))
                    If echo Then Console.WriteLine(Messages.Last)
                    Click(f, button)
                End Sub)
    End Sub

    ''' <summary>Answers the next file dialog by typing the path and pressing its open/save button.</summary>
    Public Sub AnswerFile(ByVal dlg As FileDialog, ByVal path As String)
        Enqueue(Function(f) f Is Field(dlg, "form"),
                Sub(f)
                    CType(Field(dlg, "fileNameComboBox"), ComboBox).Text = path
                    CType(Field(dlg, "openSaveButton"), Button).PerformClick()
                End Sub)
    End Sub

    ''' <summary>Answers the next print or page setup dialog: first the given step, then its OK button.</summary>
    Public Sub AnswerDialog(ByVal dlg As CommonDialog, ByVal okButton As String, Optional ByVal before As Action = Nothing)
        Enqueue(Function(f) f Is Field(dlg, "form"),
                Sub(f)
                    If before IsNot Nothing Then before()
                    CType(Field(dlg, okButton), Button).PerformClick()
                End Sub)
    End Sub

    ''' <summary>Clicks the button of that caption on a form.</summary>
    Public Sub Click(ByVal f As Control, ByVal caption As String)
        For Each c As Control In f.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = caption Then
                CType(c, Button).PerformClick()
                Return
            End If
            Click(c, caption)
        Next
    End Sub

    Private Sub Enqueue(ByVal match As Func(Of Form, Boolean), ByVal act As Action(Of Form))
        answers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(match, act))
        If poll Is Nothing Then poll = New Timer With {.Interval = 50}
        poll.Start()
    End Sub

    Private Sub poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles poll.Tick
        If answers.Count = 0 Then
            poll.Stop()
            Return
        End If
        If Environment.GetEnvironmentVariable("EZDEBUG") IsNot Nothing Then Console.WriteLine(String.Join(",", Application.OpenForms.Cast(Of Form).Select(Function(x) x.GetType.Name & x.Visible)))
        ' The first answer, in the order given, that fits a window now open.
        For Each nxt In answers
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                If f.Visible AndAlso nxt.Key.Invoke(f) Then
                    answers.Remove(nxt)
                    ' Run the answer after this tick: the timer does not tick again while a tick
                    ' runs, and an answer may open another window that needs answering.
                    f.BeginInvoke(Sub()
                                      Try
                                          nxt.Value.Invoke(f)
                                      Catch ex As Exception
                                          Console.WriteLine("answer failed: " & ex.ToString)
                                          Throw
                                      End Try
                                  End Sub)
                    Return
                End If
            Next
        Next
    End Sub
End Module
