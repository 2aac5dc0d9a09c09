Imports System.Reflection
Imports System.Windows.Forms
Imports ObvoVia

' The desktop tests share the code's static state and one display, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class DesktopTests
    Const Input As String = "PNRWatcher User Input"

    ' Runs body while a WinForms timer plays the steps on the open forms, the way a user would:
    ' each step acts on a visible form and says whether it did. Past 20 s every form is closed.
    Private Shared Function Drive(Of T)(body As Func(Of T), ParamArray steps As Func(Of Form, Boolean)()) As T
        Dim i As Integer = 0, deadline As Date = Now.AddSeconds(20)
        Using tm As New Timer With {.Interval = 100}
            AddHandler tm.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        If Now > deadline Then
                                            f.Close()
                                        ElseIf i < steps.Length AndAlso f.Visible AndAlso steps(i)(f) Then
                                            i += 1 : Exit For
                                        End If
                                    Next
                                End Sub
            tm.Start()
            Dim r As T = body()
            Assert.Equal(steps.Length, i)
            Return r
        End Using
    End Function

    Private Shared Function Dialog(title As String, act As Action(Of Form)) As Func(Of Form, Boolean)
        Return Function(f)
                   If f.Text <> title Then Return False
                   act(f)
                   Return True
               End Function
    End Function

    Private Shared Sub Press(f As Form, Optional name As String = "okButton")
        f.Controls.OfType(Of Button).First(Function(b) name = "" OrElse b.Name = name).PerformClick()
    End Sub

    Private Shared Function Type(text As String) As Func(Of Form, Boolean)
        Return Dialog(Input, Sub(f)
                                 f.Controls.OfType(Of TextBox).Single().Text = text
                                 Press(f)
                             End Sub)
    End Function

    ' A message box: its text is kept, then its button pressed.
    Private Shared Function Message(title As String, Optional seen As List(Of String) = Nothing) As Func(Of Form, Boolean)
        Return Dialog(title, Sub(f)
                                 seen?.Add(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f))
                                 Press(f, "")
                             End Sub)
    End Function

    <Fact>
    Public Sub PromptAsksAgainOnWrongFieldCount()
        Dim seen As New List(Of String)
        Dim r = Drive(Function() Actions.promptForInput({"Which cities?", "FD{0}{1}"}),
                      Type("LON"), Message("Error Occurred", seen), Type("LON, PAR"))
        Assert.Equal("FDLONPAR", r)
        Assert.Equal({"Incorrect number of fields entered"}, seen)
    End Sub
End Class
