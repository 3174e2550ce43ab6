' Handles the schedule panel's buttons by gathering rows from Main's schedule grid and passing
' them to Main. It also defines two XML-serializable project settings classes, WebLoaderProject
' and WebLoaderProject2. They carry matching fields under the same element names and differ in
' their schedule item type and the name given to Serialize. ConvertFromObsoleteWebLoaderProject
' builds a WebLoaderProject2 from a WebLoaderProject field by field, converting each schedule as
' it goes.
Imports System.Collections.Generic
Imports System.Xml.Serialization

Imports QuaraRel

Partial Public Class UCSchedulePanel2


    Private Sub btnNewSchedule_Click(sender As System.Object, e As System.EventArgs) Handles btnNewSchedule.Click
        Main.Schedule2NewRow()

    End Sub


    Private Sub btnClearSelected_Click(sender As System.Object, e As System.EventArgs) Handles btnClearSelected.Click
        ' Selected rows are gathered into a separate list first, so the loop over Rows ends before
        ' Schedule2DeleteRows is asked to act on them.
        Dim rows_to_delete As New List(Of DataGridViewRow)
        For Each dgvr As DataGridViewRow In Main.DGVSchedules2.DGV.Rows
            If dgvr.Selected Then
                rows_to_delete.Add(dgvr)

            End If
        Next
        Main.Schedule2DeleteRows(Main.DGVSchedules2, rows_to_delete)
    End Sub


    Private Sub btnClearAll_Click(sender As System.Object, e As System.EventArgs) Handles btnClearAll.Click
        ' Every row is gathered regardless of selection; an empty grid passes an empty list.
        Dim rows_to_delete As New List(Of DataGridViewRow)
        For Each dgvr As DataGridViewRow In Main.DGVSchedules2.DGV.Rows
            rows_to_delete.Add(dgvr)
        Next
        Main.Schedule2DeleteRows(Main.DGVSchedules2, rows_to_delete)
    End Sub
End Class

Public Class WebLoaderProject
    <XmlElement("url")> Public url_to_web_folder As String = ""
    <XmlElement("output_folder")> Public ouput_folder As String = ""
    <XmlElement("default_pl")> Public default_pl As String = ""
    <XmlElement("default_layout")> Public default_layout As String = ""
    ''' <summary>
    ''' XmlElement on a list writes each schedule as its own repeated schedule element, with no
    ''' wrapping container element.
    ''' </summary>
    <XmlElement("schedule")> Public schedules As New List(Of WLPSchedule)
    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "WebLoaderProject")
    End Function
    Public Shared Function DeSerialize(ByVal xmlString As String) As WebLoaderProject
        Return ObjectSerializer.DeSerialize(GetType(WebLoaderProject), xmlString)
    End Function
End Class


Public Class WebLoaderProject2
    <XmlElement("url")> Public url_to_web_folder As String = ""
    <XmlElement("output_folder")> Public output_folder As String = ""
    <XmlElement("default_pl")> Public default_pl As String = ""
    <XmlElement("default_layout")> Public default_layout As String = ""
    <XmlElement("schedule")> Public schedules As New List(Of WLPSchedule2)
    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "WebLoaderProject2")
    End Function
    Public Shared Function DeSerialize(ByVal xmlString As String) As WebLoaderProject2
        Return ObjectSerializer.DeSerialize(GetType(WebLoaderProject2), xmlString)
    End Function
    Public Shared Function ConvertFromObsoleteWebLoaderProject(old As WebLoaderProject) As WebLoaderProject2
        Dim new_proj As New WebLoaderProject2
        new_proj.url_to_web_folder = old.url_to_web_folder
        ' The old ouput_folder field feeds output_folder; both are tagged output_folder, so the
        ' two classes use the same element names for these fields.
        new_proj.output_folder = old.ouput_folder
        new_proj.default_pl = old.default_pl
        new_proj.default_layout = old.default_layout
        ' Schedule order is kept, and an empty old list gives an empty new list.
        For Each wlp_sched As WLPSchedule In old.schedules
            new_proj.schedules.Add(WLPSchedule2.ConvertFromObsoleteWLPSchedule(wlp_sched))
        Next
        Return new_proj
    End Function
End Class
