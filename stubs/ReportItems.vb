' Stand-in for the ReportItems collection that the report viewer hands to a report's expressions,
' and so to Reporte.GetItemValue; the viewer does not run here. ReportItems(name).Value gives the
' value of the named item.
Public Class ReportItems : Inherits Dictionary(Of String, ReportItem)
End Class

Public Class ReportItem
    Public Property Value As Object
End Class
