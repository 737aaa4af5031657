' Column that makes station cells; its Objectid is their last fallback.
Imports System.Windows.Forms
Public Class DatagridViewStationColumn
    Inherits CyretiaCol
    Public Objectid As galrivioObjectId = galrivioObjectId.Null()

    Public Sub New()
        CellTemplate = New DatagridViewStationCell()
    End Sub


End Class
