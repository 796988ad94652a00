Imports Microsoft.Win32
Imports Zalrovan.Mos.Access2013
Imports Zalrovan.Mos.Core

''' <summary>
''' The rules the jobs rest on: how a task is graded, and how settings are applied and given back.
''' </summary>
Public Class FoundationTests

    ''' <summary>
    ''' Records each hook that AbstractVerifier calls, in order, in Calls, and answers each hook
    ''' with the flag set on it. This shows which checks isSuccess runs for each mode, and in what
    ''' sequence.
    ''' </summary>
    Private Class ProbeVerifier
        Inherits AbstractVerifier
        Public Calls As New List(Of String)
        ''' <summary>
        ''' Inner answers VerifyInner, Real answers VerifyRealInner and Mistake answers
        ''' VerifyInnerMistake. NeedMistake drives IsNeedMistakeCheckAtReal, and Throws makes
        ''' SaveInner fail.
        ''' </summary>
        Public Inner, Real, Mistake, NeedMistake, Throws As Boolean
        Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
            Get
                Return NeedMistake
            End Get
        End Property
        Protected Overrides Sub SaveInner()
            Calls.Add("Save")
            If Throws Then Throw New InvalidOperationException("no such table")
        End Sub
        Protected Overrides Function VerifyInner() As Boolean
            ' Logging Mode shows that isSuccess has already set it by the time the check runs.
            Calls.Add("Inner:" & Mode.ToString())
            Return Inner
        End Function
        Protected Overrides Function VerifyRealInner() As Boolean
            Calls.Add("Real:" & Mode.ToString())
            Return Real
        End Function
        Protected Overrides Function VerifyInnerMistake() As Boolean
            Calls.Add("Mistake")
            Return Mistake
        End Function
    End Class

    ''' <summary>
    ''' In practice mode Save runs first and then only VerifyInner. The mistake check is not called
    ''' even with NeedMistake set, and Real=False has no effect.
    ''' </summary>
    <Fact>
    Public Sub PracticeGradesWithTheInnerCheckAfterSaving()
        Dim v As New ProbeVerifier With {.Inner = True, .Real = False, .NeedMistake = True}
        Assert.True(v.isSuccess(Nothing, Nothing, TestMode.Practice))
        Assert.Equal({"Save", "Inner:Practice"}, v.Calls)
    End Sub

    <Fact>
    Public Sub RealModeAddsTheMistakeCheckOnlyWhereAsked()
        ' In real mode VerifyRealInner passes, but with NeedMistake set the failing mistake check
        ' decides the result. With NeedMistake off, the same flags pass.
        Dim v As New ProbeVerifier With {.Real = True, .Mistake = False, .NeedMistake = True}
        Assert.False(v.isSuccess(Nothing, Nothing, TestMode.Real))
        Assert.Equal({"Save", "Real:Real", "Mistake"}, v.Calls)
        Dim w As New ProbeVerifier With {.Real = True, .Mistake = False, .NeedMistake = False}
        Assert.True(w.isSuccess(Nothing, Nothing, TestMode.Real))
    End Sub

    <Fact>
    Public Sub AVerifierThatThrowsHasFailedItsCheck()
        ' An exception from SaveInner does not escape isSuccess. The task is graded as failed even
        ' though Inner is True.
        Dim v As New ProbeVerifier With {.Inner = True, .Throws = True}
        Assert.False(v.isSuccess(Nothing, Nothing, TestMode.Practice))
    End Sub

    <Fact>
    Public Sub AccessRegisteredByItsInstallIsFoundAsAccess2013()
        ' The test run registers the stand-in as an install does: ProgID and a .accdb program of file version 15.
        Assert.True(Access15Manager.Instance.IsInstalledApplication)
        Assert.False(Access15Manager.Instance.IsInstalled2016Application)
        ' An install whose program path has no spaces may still quote it.
        Using command = Registry.ClassesRoot.OpenSubKey("access.application.15\shell\open\command", True)
            Dim registered = CStr(command.GetValue(""))
            Dim exe = registered.Substring(0, registered.IndexOf(" "c))
            command.SetValue("", $"""{exe}"" ""%1""")
            Try
                Assert.True(Access15Manager.Instance.IsInstalledApplication)
            Finally
                command.SetValue("", registered)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SettingsWorkerAppliesTheExamValueAndGivesTheLearnersBack()
        ' VBAWarnings starts at 2. InitializeSettings must set it to 1, and FinalizeSettings must
        ' bring back 2. That restore comes from a second worker instance, so the learner's value
        ' has to be kept beyond the first instance.
        Const key As String = "Software\Microsoft\Office\15.0\Access\Security"
        Using k = Registry.CurrentUser.CreateSubKey(key)
            k.SetValue("VBAWarnings", 2)
        End Using
        ' The program makes a new worker for each step, as TestManager does.
        Call New SettingsWorkerAll().InitializeSettings()
        Assert.Equal(1, Registry.CurrentUser.OpenSubKey(key).GetValue("VBAWarnings"))
        Call New SettingsWorkerAll().FinalizeSettings()
        Assert.Equal(2, Registry.CurrentUser.OpenSubKey(key).GetValue("VBAWarnings"))
    End Sub
End Class
