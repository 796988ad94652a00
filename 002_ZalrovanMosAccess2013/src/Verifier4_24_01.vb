' Checks that the 顧客入力 form's detail section holds exactly 16 controls, that every name in
' ControlNames belongs to a text box among them, and that the first listed control sits at Top 342
' or 345. VerifyInner first opens the form in design view if it is not loaded, because Access's
' Forms collection lists only open forms. It then scans that collection for the form by name. Each
' COM object taken from Access is released in a Finally block, and the form is closed without
' saving at the end. SaveInner saves the form through DoCmdSave.
Imports System.Linq
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

''' <summary>
''' MS_36_4_24_01.accdb
''' データシートビューのコントロールの表示形式を以下の通りに設定したか検証します。
''' </summary>
Public Class Verifier4_24_01
	Inherits AbstractAccessVerifier

	Private Const FormName As String = "顧客入力"

	''' <summary>
	''' Text box names that must all be found on the form; the list's count of 8 is compared with
	''' the number of text boxes that matched.
	''' </summary>
	Private Shared ReadOnly ControlNames As New List(Of String)({
		"顧客ID",
		"氏名",
		"フリガナ",
		"郵便番号",
		"都道府県",
		"住所",
		"電話番号",
		"性別"
	})

	Protected Overrides Sub SaveInner()
		Me.WorkOfficeManager.DoCmdSave(AcObjectType.acForm, Me.FormName)
	End Sub

	Protected Overrides Function VerifyInner() As Boolean
		'フォームが存在しない場合、処理を抜ける
		If Not Me.WorkOfficeManager.IsExistsForm(Me.FormName) Then
			Return False
		End If
		If Not Me.WorkOfficeManager.IsLoadedForm(Me.FormName) Then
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

					' Any other total of detail controls, labels included, rejects this form
					' before any names are checked.
					If controls.Count <> 16 Then
						Continue For
					End If

					Dim controlCount As Integer = 0
					Dim control As Access.Control = Nothing
					For j As Integer = 0 To controls.Count - 1
						Try
							control = controls(j)

							If TypeOf control IsNot access.TextBox Then
								Continue For
							End If
							If Not ControlNames.Contains(control.Name) Then
								Continue For
							End If

							' Only text boxes whose name is in ControlNames are counted; other
							' control types and unlisted names are skipped.
							controlCount += 1

						Finally

							Access15Manager.ComObjectRelease(control)
							control = Nothing

						End Try
					Next
					If ControlNames.Count <> controlCount Then
						Continue For
					End If


					Try
						' Looks the control up by the first listed name, 顧客ID. The Continue For
						' below moves on to the next form, so isVerified stays False when the Top
						' is neither 342 nor 345.
						control = controls(ControlNames.First)
						If Not control.Top = 342 AndAlso
								Not control.Top = 345 Then
							Continue For
						End If
					Finally
						Access15Manager.ComObjectRelease(control)
						control = Nothing
					End Try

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
