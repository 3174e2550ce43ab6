' Lets a property grid edit a TextList property through a modal dialog. GetEditStyle requests
' modal style when there is a target instance. EditValue then opens DialogTextListProperty and
' returns its result as the new property value.
Imports System
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Public Class TextListEditor
    Inherits UITypeEditor
    Private service As IWindowsFormsEditorService
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

        If Not context Is Nothing AndAlso Not context.Instance Is Nothing _
          AndAlso Not provider Is Nothing Then

            service = CType(provider.GetService(GetType _
               (IWindowsFormsEditorService)),  _
               IWindowsFormsEditorService)

            If Not service Is Nothing Then
                ' The dialog title is built from the property's display name. The value is cast to
                ' TextList, so the property must hold a TextList or Nothing.
                Return QSPro7X_LD.DialogTextListProperty.Edit(CType(value, TextList), _
                                                    "Edit " & context.PropertyDescriptor.DisplayName)
            End If
        End If
        ' Without a context, instance, provider or editor service, the original value is returned
        ' and the property stays unchanged.
        Return value
    End Function

    Public Overrides Function GetEditStyle(ByVal context As _
      ITypeDescriptorContext) As UITypeEditorEditStyle

        If Not context Is Nothing AndAlso Not context.Instance _
          Is Nothing Then
            Return UITypeEditorEditStyle.Modal
        Else
            Return MyBase.GetEditStyle(context)
        End If
    End Function
End Class
