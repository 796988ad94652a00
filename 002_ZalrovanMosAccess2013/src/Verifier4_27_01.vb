' Checks that the 顧客入力 form's Picture property equals 背景.jpg. VerifyInner opens the form in design
' view if it is not loaded, walks the open Forms collection and stops at the first form with both
' the right name and the right picture. The Finally block releases the COM objects and closes the
' form without saving. SaveInner saves the form.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

''' <summary>
''' MS_36_4_24_04.accdb
''' </summary>
Public Class Verifier4_27_01
	Inherits AbstractAccessVerifier

	Private Const FormName As String = "顧客入力"
	Private Const PictureName As String = "背景.jpg"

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
		Dim forms As Forms = Nothing
		Dim form As Form = Nothing

		Try
			db = access.CurrentDb
			forms = access.Forms
			Dim isVerified As Boolean = False

			For i As Integer = 0 To forms.Count - 1

				' Releases the form held from the previous pass before taking the next one, so
				' only the last form taken is left for the Finally block.
				Access15Manager.ComObjectRelease(form)
				form = forms(i)

				If Not Me.FormName.Equals(form.Name) Then
					Continue For
				End If

				If Not Me.PictureName.Equals(form.Picture) Then
					Continue For
				End If

				isVerified = True
				Exit For
			Next

			Return isVerified

		Finally
			Access15Manager.ComObjectRelease(form)
			form = Nothing
			Access15Manager.ComObjectRelease(forms)
			forms = Nothing
			Access15Manager.ComObjectRelease(db)
			db = Nothing

			Me.WorkOfficeManager.CloseForm(Me.FormName, AcCloseSave.acSaveNo)
		End Try

	End Function

End Class
