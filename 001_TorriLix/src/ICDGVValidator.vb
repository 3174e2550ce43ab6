''' <summary>
''' Contract for checking a value, reporting the last failure and summarising the criteria.
''' </summary>
Public Interface ICDGVValidator

    Function Validate(ByVal value As Object) As Boolean
    Function LastError() As String
    Function ValidationCriteriaSummary() As String

End Interface
