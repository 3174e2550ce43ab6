' Contract for turning an object into a string for the database and back.
Option Explicit On
Option Strict On


Public Interface IDBTranslatable

    Function Serialize() As String
    Function DeSerialize(ByVal dbString As String) As Object
End Interface
