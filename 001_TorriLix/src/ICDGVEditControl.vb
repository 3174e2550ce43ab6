''' <summary>
''' Contract for an editor that creates or refills a Windows Forms control for a value at a
''' position, exposing the value, its type and whether it is unchanged.
''' </summary>
Public Interface ICDGVEditControl

    ''' <summary>
    ''' Create, edit and multi-edit each come in an RO and an RW form.
    ''' </summary>
    Enum EditType
        etCreateRO
        etCreateRW
        etEditRO
        etEditRW
        etMultiEditRO
        etMultiEditRW
    End Enum
    Function CreateEditorControl(ByVal topLeft As System.Drawing.Point, ByVal et As ICDGVEditControl.EditType) As System.Windows.Forms.Control
    Function ControlType() As Type
    Function FillExistingControl(ByVal ctrl As System.Windows.Forms.Control, ByVal et As ICDGVEditControl.EditType, ByVal value As Object) As System.Windows.Forms.Control
    Property Value() As Object
    Property UnChanged() As Boolean
    ReadOnly Property ValueType() As System.Type
End Interface
