' Holds the delegate type used to report progress from a progress stream.
Namespace TALNENIX
	Public Delegate Sub ProgressStreamReportDelegate(ByVal sender As Object, ByVal args As ProgressStreamReportEventArgs)
End Namespace
