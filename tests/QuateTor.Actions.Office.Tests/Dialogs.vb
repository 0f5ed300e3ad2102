Imports System.Threading
Imports System.Windows.Forms

''' <summary>Answers the dialog that a job step shows on its own thread, as a user would.</summary>
Friend Module Dialogs

    ''' <summary>Waits on another thread for the next dialog and runs the answer on the dialog's thread; if the answer fails, the dialog is closed.</summary>
    Public Sub Answer(answer As Action(Of Form))
        Dim t As New Thread(Sub()
                                For i = 1 To 400
                                    Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible)
                                    If f IsNot Nothing AndAlso f.IsHandleCreated Then
                                        Thread.Sleep(200)
                                        f.Invoke(Sub()
                                                     Try
                                                         answer(f)
                                                     Catch
                                                         f.Close()
                                                         Throw
                                                     End Try
                                                 End Sub)
                                        Return
                                    End If
                                    Thread.Sleep(50)
                                Next
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>The first control of that type on the form, searched through its children.</summary>
    Public Function Find(Of T As Control)(c As Control) As T
        Return If(TryCast(c, T), c.Controls.Cast(Of Control)().Select(Function(x) Find(Of T)(x)).FirstOrDefault(Function(x) x IsNot Nothing))
    End Function

End Module
