' Code-behind class paired with a XAML file; it adds no members of its own.
Imports System.Windows.Controls

Public Class UCEditMode

End Class
