' Checks that all eight text boxes listed in ControlsNameAndTop sit in the 顧客入力 form's detail
' section at the exact Left and Top given for each, with 16 controls in that section. Unlike the
' other checks, VerifyInner returns False when the form is already open; otherwise it opens the
' form in design view itself. It then finds the form among the open forms, counts text boxes whose
' name and position both match, and closes the form unsaved in Finally. SaveInner is empty, so
' nothing is saved for this check.
Imports System.Collections.Generic
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

''' <summary>
''' MS_36_4_24_03.accdb
''' データシートビューのコントロール配置が以下の通りかを検証します。
''' </summary>
Public Class Verifier4_26_01
	Inherits AbstractAccessVerifier

	Private Const FormName As String = "顧客入力"

	''' <summary>
	''' Built once on first read and then kept in controlsNameAndTopCache. Point.X is the expected
	''' Left and Point.Y the expected Top, so every control shares Left 2265 while the Tops step
	''' down by 465 from 345 to 3600.
	''' </summary>
	Private Shared ReadOnly Property ControlsNameAndTop() As Dictionary(Of String, System.Drawing.Point)
		Get
			If controlsNameAndTopCache IsNot Nothing Then
				Return controlsNameAndTopCache
			End If
			controlsNameAndTopCache = New Dictionary(Of String, System.Drawing.Point)
			controlsNameAndTopCache.Add("顧客ID", New System.Drawing.Point(2265, 345))
			controlsNameAndTopCache.Add("氏名", New System.Drawing.Point(2265, 810))
			controlsNameAndTopCache.Add("フリガナ", New System.Drawing.Point(2265, 1275))
			controlsNameAndTopCache.Add("郵便番号", New System.Drawing.Point(2265, 1740))
			controlsNameAndTopCache.Add("都道府県", New System.Drawing.Point(2265, 2205))
			controlsNameAndTopCache.Add("住所", New System.Drawing.Point(2265, 2670))
			controlsNameAndTopCache.Add("電話番号", New System.Drawing.Point(2265, 3135))
			controlsNameAndTopCache.Add("性別", New System.Drawing.Point(2265, 3600))
			Return controlsNameAndTopCache
		End Get
	End Property
	Private Shared controlsNameAndTopCache As Dictionary(Of String, System.Drawing.Point)

	Protected Overrides Sub SaveInner()
	End Sub

	Protected Overrides Function VerifyInner() As Boolean

		'フォームが存在しない場合、処理を抜ける
		If Not Me.WorkOfficeManager.IsExistsForm(Me.FormName) Then
			Return False

			'フォームは閉じておく
			'開いておくと、レイアウトのControlList取得時のエラーにこだわってしまう
		ElseIf Me.WorkOfficeManager.IsLoadedForm(Me.FormName) Then
			Return False

			'フォームをデザインモードで開く
		Else
			Call Me.WorkOfficeManager.OpenForm(Me.FormName, AcFormView.acDesign)
		End If

		Dim access As Application = Me.WorkOfficeManager.Application
		Dim db As Dao.Database = Nothing
		Dim currentProject As CurrentProject = Nothing
		Dim forms As Forms = Nothing

		Try
			db = access.CurrentDb
			currentProject = access.CurrentProject
			forms = access.Forms
			Dim isVerified As Boolean = False

			For i As Integer = 0 To forms.Count - 1
				Dim form As Form = Nothing
				Dim detail As Section = Nothing
				Dim controls As Access.Children = Nothing
				Try

					form = forms(i)

					If Not Me.FormName.Equals(form.Name) Then
						Continue For
					End If

					detail = form.Section(AcSection.acDetail)
					controls = detail.Controls

					' Any total other than 16 detail controls skips the form.
					If controls.Count <> 16 Then
						Continue For
					End If

					Dim controlCount As Integer = 0
					Dim control As Access.Control = Nothing
					Dim txt As TextBox = Nothing
					For j As Integer = 0 To controls.Count - 1
						Try

							control = controls(j)

							If TypeOf control IsNot Access.TextBox Then
								Continue For
							End If
							' The control is viewed as a TextBox so that Left and Top can be read;
							' txt and control are both released in the Finally below.
							txt = control
							If Not ControlsNameAndTop.ContainsKey(txt.Name) Then
								Continue For
							End If

							Dim point As System.Drawing.Point = ControlsNameAndTop(txt.Name)
							' Both coordinates must match exactly. For example, a 住所 box at Left
							' 2265 and Top 2671 is not counted, which leaves 7 of 8 and a False
							' result.
							If Not point.X = txt.Left Then
								Continue For
							End If
							If Not point.Y = txt.Top Then
								Continue For
							End If

							controlCount += 1

						Finally
							Access15Manager.ComObjectRelease(txt)
							txt = Nothing
							Access15Manager.ComObjectRelease(control)
							control = Nothing
						End Try
					Next
					' The form is accepted only when all eight entries matched.
					If ControlsNameAndTop.Count <> controlCount Then
						Continue For
					End If

					'フィールドリストに存在する全てのフィールドが配置されているならTrue
					isVerified = True

				Finally
					Access15Manager.ComObjectRelease(controls)
					controls = Nothing
					Access15Manager.ComObjectRelease(detail)
					detail = Nothing
					Access15Manager.ComObjectRelease(form)
					form = Nothing
				End Try

			Next i

			Return isVerified

		Finally
			If Me.WorkOfficeManager.IsLoadedForm(Me.FormName) Then
				Call Me.WorkOfficeManager.CloseForm(Me.FormName, AcCloseSave.acSaveNo)
			End If

			Access15Manager.ComObjectRelease(forms)
			forms = Nothing
			Access15Manager.ComObjectRelease(currentProject)
			currentProject = Nothing
			Access15Manager.ComObjectRelease(db)
			db = Nothing
		End Try

	End Function

End Class
