' Checks that the detail section of the 顧客入力 form has a BackColor equal to MeanBackColor.
' VerifyInner opens the form in design view if needed, since the Forms collection holds only open
' forms. It then finds the form by name and compares the colour. Its Finally block closes the form
' without saving and releases the COM objects it took. SaveInner saves the form.
Imports System.Linq
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

''' <summary>
''' MS_36_4_24_02.accdb
''' ouput01をコントロールのスタイル[背景色]を「12団549号 標準色 標準色 緑」で設定したか検証します。
''' </summary>
Public Class Verifier4_25_01
	Inherits AbstractAccessVerifier

	Private Const FormName As String = "顧客入力"
	''' <summary>
	''' Exact BackColor value the detail section must hold; any other value leaves the result False.
	''' </summary>
	Private Const MeanBackColor As Integer = 5025058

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
				Try

					form = forms(i)

					If Not Me.FormName.Equals(form.Name) Then
						Continue For
					End If
					If Not form.Section(AcSection.acDetail).BackColor = MeanBackColor Then
						Continue For
					End If
					isVerified = True

				Finally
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
