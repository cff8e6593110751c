Imports System.Reflection
Imports System.Threading

<Assembly: TestGuard>

''' <summary>
''' Every test of the assembly starts with no window of an earlier test left open and ends within a
''' time limit: a test still running after LIMIT_S seconds is failed and its windows are closed (a
''' modal window left open would block its thread for ever); a test that still does not end within
''' as long again ends the run (with a thread dump in the log), so a run never hangs.
''' </summary>
<AttributeUsage(AttributeTargets.Assembly Or AttributeTargets.Class Or AttributeTargets.Method)>
Public Class TestGuard
    Inherits Xunit.Sdk.BeforeAfterTestAttribute

    Private Const LIMIT_S As Integer = 60
    Private Shared oWatch As Timer
    Private Shared mName As String
    Private Shared mOverdue As Integer
    ''' <summary>Mono's Application.RemoveForm: takes a window that does not close out of Application.OpenForms.</summary>
    Private Shared ReadOnly oRemoveForm As MethodInfo = GetType(Application).GetMethod("RemoveForm", BindingFlags.NonPublic Or BindingFlags.Static)

    Public Overrides Sub Before(ByVal oTest As MethodInfo)
        CloseForms(True)
        mName = oTest.DeclaringType.Name & "." & oTest.Name
        Interlocked.Exchange(mOverdue, 0)
        oWatch = New Timer(AddressOf OnOverdue, Nothing, LIMIT_S * 1000, 5000)
    End Sub

    Public Overrides Sub After(ByVal oTest As MethodInfo)
        oWatch.Dispose()
        If mOverdue > 0 Then Throw New TimeoutException(mName & " ran over " & LIMIT_S & " s; its windows were closed")
    End Sub

    ''' <summary>
    ''' Every 5 s past the limit: the open windows are closed on their own threads; past twice the
    ''' limit the run ends.
    ''' </summary>
    Private Shared Sub OnOverdue(ByVal o As Object)
        Dim n As Integer = Interlocked.Increment(mOverdue)
        If n = 1 Then Console.WriteLine("TestGuard: {0} still running after {1} s; windows: {2}", mName, LIMIT_S,
                                        String.Join(", ", Forms().Select(Function(f) f.GetType().Name & If(f.Modal, " (modal)", ""))))
        If n * 5 > LIMIT_S Then
            Process.Start("kill", "-QUIT " & Process.GetCurrentProcess().Id).WaitForExit()
            Thread.Sleep(2000)
            Console.WriteLine("TestGuard: {0} hangs; the test run is ended", mName)
            Process.GetCurrentProcess().Kill()
        End If
        CloseForms(False)
    End Sub

    Private Shared Function Forms() As Form()
        Try
            Return Application.OpenForms.Cast(Of Form).ToArray()
        Catch ex As InvalidOperationException
            Return New Form() {}
        End Try
    End Function

    ''' <summary>
    ''' Closes every open window on the thread that made it, as its owner does: the windows that
    ''' refuse a user's close are told first that their owner shuts them (mParentShutdownRequest,
    ''' mCloseFlag); modal ones end by their dialog result. At the start of a test they are also
    ''' hidden and disposed, so that no window of an earlier test is found or used by the next.
    ''' </summary>
    Friend Shared Sub CloseForms(ByVal bStart As Boolean)
        For Each f As Form In Forms().Reverse()
            Dim oClose As MethodInvoker = Sub()
                                              Try
                                                  For Each sFlag As String In {"mParentShutdownRequest", "mCloseFlag"}
                                                      Dim oFlag As FieldInfo = f.GetType().GetField(sFlag)
                                                      If oFlag IsNot Nothing AndAlso oFlag.FieldType Is GetType(Boolean) Then oFlag.SetValue(f, True)
                                                  Next
                                                  If f.Modal Then
                                                      f.DialogResult = DialogResult.Cancel
                                                  Else
                                                      ' Mono ignores the close of a disabled window.
                                                      f.Enabled = True
                                                      f.Close()
                                                  End If
                                                  If bStart Then
                                                      ' Hidden and, if need be, taken out of OpenForms: a window may refuse its close
                                                      ' (a Remove Key window left by a cabinet job, whose Dispose does nothing).
                                                      f.Visible = False
                                                      f.Dispose()
                                                      If Forms().Contains(f) Then oRemoveForm?.Invoke(Nothing, {f})
                                                  End If
                                              Catch ex As Exception
                                              End Try
                                          End Sub
            Try
                If f.InvokeRequired Then f.BeginInvoke(oClose) Else oClose()
            Catch ex As Exception
            End Try
        Next
        If bStart Then Application.DoEvents()
    End Sub
End Class
