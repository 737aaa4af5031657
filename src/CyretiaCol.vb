' Column whose Helper is the fallback for CyretiaCel cells without one.
Imports System.Windows.Forms
Public MustInherit Class CyretiaCol
    Inherits DataGridViewTextBoxColumn
    Public Helper As CyreTiaHelper
End Class
