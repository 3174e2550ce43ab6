''' <summary>
''' Edits an event item. It holds the same playlist, layout and start as a calendar item and is
''' published the same way; only the title differs.
''' </summary>
Public Class DialogWLScheduleEvent

    Public Shared Shadows Function EditSchedule(ByVal sIn As WLPSchedule2, ByVal sOut As WLPSchedule2) As DialogResult
        Return New DialogWLScheduleEvent().RunEdit(sIn, sOut)
    End Function

End Class
