Imports System.IO

''' <summary>
''' Base of the per-task verifiers. The program finds each one by name through VerifierFactory and
''' asks isSuccess once the learner's work has been handed in.
''' </summary>
Public MustInherit Class AbstractVerifier
    Private _mode As TestMode

    ''' <summary>
    ''' The mode of the test being graded, set by isSuccess before any check runs.
    ''' </summary>
    Protected ReadOnly Property Mode As TestMode
        Get
            Return _mode
        End Get
    End Property

    ''' <summary>
    ''' True where real mode also runs VerifyInnerMistake.
    ''' </summary>
    Protected Overridable ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Saves the object under test in the learner's session before it is checked.
    ''' </summary>
    Protected MustOverride Sub SaveInner()

    Protected MustOverride Function VerifyInner() As Boolean

    ''' <summary>
    ''' The real-mode check; the practice check unless a verifier accepts more in real mode.
    ''' </summary>
    Protected Overridable Function VerifyRealInner() As Boolean
        Return VerifyInner()
    End Function

    ''' <summary>
    ''' The check that nothing else was changed by mistake.
    ''' </summary>
    Protected Overridable Function VerifyInnerMistake() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Grades one task. A verifier that throws has failed its check; the exception is logged.
    ''' </summary>
    Public Function isSuccess(question As MosDataSet.QuestionRow, resultFile As FileInfo, testMode As TestMode) As Boolean
        _mode = testMode
        Try
            SaveInner()
            If testMode = TestMode.Real Then
                Return VerifyRealInner() AndAlso (Not IsNeedMistakeCheckAtReal OrElse VerifyInnerMistake())
            End If
            Return VerifyInner()
        Catch ex As Exception
            LogUtility.WriteException(ex, TraceEventType.Warning, Me.GetType().Name)
            Return False
        End Try
    End Function
End Class
