Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' Base of the Access verifiers: they read the learner's live Access session.
''' </summary>
Public MustInherit Class AbstractAccessVerifier
    Inherits AbstractVerifier

    ''' <summary>
    ''' The learner's session, in which the verifiers read, close and reopen objects.
    ''' </summary>
    Protected ReadOnly Property WorkOfficeManager As Access15Manager
        Get
            Return Access15Manager.Instance
        End Get
    End Property

    ''' <summary>
    ''' The property's value as text; Nothing when the field has no such property.
    ''' </summary>
    Protected Function GetPropertyValue(field As Field, propertyName As String) As String
        Try
            Return CStr(field.Properties(propertyName).Value)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
