' Checks the tab order of the ツアー別顧客検索 form. Its detail section must hold exactly 10 controls, and
' the text boxes named in ControlsName must have strictly rising TabIndex values in the order the
' list gives. VerifyInner opens the form in design view if it is not loaded and finds it among the
' open forms. It records each listed text box's TabIndex, then walks the records comparing each
' with the previous one. COM objects are released in Finally blocks, and SaveInner saves the form.
Imports System.Collections.Generic
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

''' <summary>
''' MS_36_4_24_06.accdb
''' </summary>
Public Class Verifier4_28_01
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

					If controls.Count <> 10 Then
						Continue For
					End If

					Dim controlCount As Integer = 0
					Dim control As Access.Control = Nothing
					Dim txt As TextBox = Nothing
					' Holds one entry per listed name, added in ControlsName order and starting at
					' -1, which marks a text box that was not found.
					Dim tabIndex As New Dictionary(Of String, Integer)

					Dim lastIndex As Integer = -1


					For Each name As String In Me.ControlsName
						tabIndex.Add(name, -1)
					Next

					'タブ順序書式の取得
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

							' Keeps the TabIndex of a listed text box; controls that are not text
							' boxes or not listed leave the entries unchanged.
							tabIndex(txt.Name) = txt.TabIndex

						Finally
							Access15Manager.ComObjectRelease(txt)
							txt = Nothing
							Access15Manager.ComObjectRelease(control)
							control = Nothing
						End Try
					Next

					'タブ順序の判断
					For Each index As KeyValuePair(Of String, Integer) In tabIndex
						' Each value must exceed the one before it. For example, 0,1,2,3,4 passes,
						' while 0,2,1 fails at the 1; a box left at -1 also fails.
						If index.Value <> -1 AndAlso lastIndex < index.Value Then
							lastIndex = index.Value
						Else
							lastIndex = -1
							Exit For
						End If
					Next
					If lastIndex = -1 Then
						' -1 here means the order check failed, so the search over forms ends with
						' isVerified still False; the Finally below still runs.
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
			Access15Manager.ComObjectRelease(forms)
			forms = Nothing
			Access15Manager.ComObjectRelease(currentProject)
			currentProject = Nothing
			Access15Manager.ComObjectRelease(db)
			db = Nothing
		End Try
	End Function

End Class
