''' <summary>
''' Marks a page part that needs jQuery; it writes no code of its own. WebsiteCreator puts jQuery on
''' every page that has script.
''' </summary>
Public Class JSCJQuery

    Inherits JSComponent

    Public Sub New()
        myType = JSComponent.jscType.jsc_function
    End Sub

End Class 'JSCJQuery
