' A grid column whose cells are created from a DatagridViewDistCell template.
Imports System.Windows.Forms

Public Class DatagridViewDistColumn
    Inherits CyretiaCol

    Public Sub New()
        CellTemplate = New DatagridViewDistCell
    End Sub

End Class
