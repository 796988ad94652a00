' Checks the vertical arrangement of the ツアー別顧客検索 form. Its detail section must hold 10 controls,
' and the text boxes named in ControlsName must have strictly rising Top values in list order, so
' they run downward from コース名 to 都道府県. VerifyInner opens the form in print preview if it is not
' loaded and finds it among the open forms. It records each listed box's Top, compares each value
' with the previous one, and closes the form unsaved in Finally. SaveInner saves the form.
Imports System.Collections.Generic
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

''' <summary>
''' MS_36_4_27_04.accdb
''' Preview01で以下を確認する
''' </summary>
Public Class Verifier4_29_01
	Inherits AbstractAccessVerifier

	Private Const FormName As String = "ツアー別顧客検索"

	Private Shared ReadOnly ControlsName As List(Of String) = New List(Of String)(
	{
		"コース名",
		"顧客ID",
		"氏名",
		"人数",
		"都道府県"
	})

	Protected Overrides Sub SaveInner()
		Call Me.WorkOfficeManager.DoCmdSave(AcObjectType.acForm, Me.FormName)
	End Sub

	Protected Overrides Function VerifyInner() As Boolean
		'フォームが存在しない場合、処理を抜ける
		If Not Me.WorkOfficeManager.IsExistsForm(Me.FormName) Then
			Return False
		End If
		If Not Me.WorkOfficeManager.IsLoadedForm(Me.FormName) Then
			Call Me.WorkOfficeManager.OpenForm(Me.FormName, AcFormView.acPreview)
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

					If controls.Count <> 10 Then
						Continue For
					End If

					Dim controlCount As Integer = 0
					Dim control As Access.Control = Nothing
					Dim txt As TextBox = Nothing
					' Named tabIndex, but filled below with each text box's Top; each entry starts
					' at -1, which marks a listed text box that was not found.
					Dim tabIndex As New Dictionary(Of String, Integer)

					Dim lastIndex As Integer = -1

					For Each name As String In Me.ControlsName
						tabIndex.Add(name, -1)
					Next

					For j As Integer = 0 To controls.Count - 1
						Try
							control = controls(j)

							If TypeOf control IsNot access.TextBox Then
								Continue For
							End If

							txt = control

							If Not tabIndex.ContainsKey(txt.Name) Then
								Continue For
							End If

							' Records the box's Top; controls that are not text boxes, and
							' unlisted names, are skipped.
							tabIndex(txt.Name) = txt.Top

						Finally
							Access15Manager.ComObjectRelease(txt)
							txt = Nothing
							Access15Manager.ComObjectRelease(control)
							control = Nothing
						End Try
					Next

					For Each index As KeyValuePair(Of String, Integer) In tabIndex
						' Tops must strictly increase. For example, 345, 810, 1275 passes, while
						' two boxes at the same Top fail, as does any box still at -1.
						If index.Value <> -1 AndAlso lastIndex < index.Value Then
							lastIndex = index.Value
						Else
							lastIndex = -1
							Exit For
						End If
					Next
					If lastIndex = -1 Then
						' A failed order ends the search across forms with isVerified False; the
						' Finally below still releases the objects.
						Exit For
					End If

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
