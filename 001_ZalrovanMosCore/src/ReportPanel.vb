''' <summary>
''' 成績1件の概要(テスト名・実施日時・所要時間・得点・合否)と、その時の画面を再現するボタン
''' </summary>
''' <remarks>TestResultDetailPanel がこれを継承して問題別の結果を加えます。</remarks>
Public Class ReportPanel

    ''' <summary>成績を読むデータセット</summary>
    Public Property DataSource As MosDataSet
        Get
            Return _dataSource
        End Get
        Set(value As MosDataSet)
            _dataSource = value
            ' Setting either property reloads the labels, so DataSource and TestResultId may be
            ' set in either order; LoadReport just returns until both identify a row.
            Me.LoadReport()
        End Set
    End Property
    Private _dataSource As MosDataSet

    ''' <summary>表示する成績の Id</summary>
    Public Property TestResultId As Integer
        Get
            Return _testResultId
        End Get
        Set(value As Integer)
            _testResultId = value
            ' A derived LoadReport override also runs on each of these assignments.
            Me.LoadReport()
        End Set
    End Property
    Private _testResultId As Integer

    ''' <summary>表示する成績(データセットか Id が未設定なら Nothing)</summary>
    Protected ReadOnly Property TestResult As MosDataSet.TestResultRow
        Get
            If _dataSource Is Nothing Then Return Nothing
            ' FindByTestResultId returns Nothing when no row carries this Id, which LoadReport
            ' treats as nothing to show.
            Return _dataSource.TestResult.FindByTestResultId(_testResultId)
        End Get
    End Property

    ''' <summary>
    ''' 成績の概要を表示します。
    ''' </summary>
    Protected Overridable Sub LoadReport()
        Dim tr As MosDataSet.TestResultRow = Me.TestResult
        ' When no row is found, the labels keep whatever text they showed before.
        If tr Is Nothing Then Return
        Me.TestNameLabel.Text = tr.TestRow.Name
        Me.TestDateLabel.Text = String.Format("実施日時: {0:yyyy/MM/dd HH:mm}", tr.TestDate)
        Me.RequiredTimeLabel.Text = String.Format("所要時間: {0:hh\:mm\:ss}", tr.RequiredTime)
        ' Only the full point is shown here, while the printed report also lists the passing
        ' point.
        Me.PointLabel.Text = String.Format("得点: {0} / {1} 点", tr.Point, AssemblyUtility.GetFullPoint())
        Me.SuccessLabel.Text = If(tr.IsSuccess, "合格", "不合格")
        ' The colour follows the same IsSuccess test as the text: green for pass, red for fail.
        Me.SuccessLabel.ForeColor = If(tr.IsSuccess, Color.SeaGreen, Color.Firebrick)
    End Sub

    Private Sub ConfirmButton_Click(sender As Object, e As EventArgs) Handles ConfirmButton.Click
        ' Only the Id is passed, so handlers look the result up in their own data; the event fires
        ' even if that Id has no row.
        RaiseEvent ConfirmButtonClicked(Me, New ConfirmButtonClickedEventArgs(Me.TestResultId))
    End Sub

    Public Event ConfirmButtonClicked(sender As Object, e As ConfirmButtonClickedEventArgs)

    ''' <summary>
    ''' 「このテストを実施した時の画面を再現する」ボタンのイベント引数
    ''' </summary>
    Public Class ConfirmButtonClickedEventArgs
        Inherits EventArgs

        Public Sub New(testResultId As Integer)
            Me.TestResultId = testResultId
        End Sub

        ''' <summary>再現する成績の Id</summary>
        Public ReadOnly Property TestResultId As Integer
    End Class
End Class
