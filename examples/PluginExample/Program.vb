' A calling plug-in's part, and no more: the CAD side answers picks from typed input, and a form
' shows the library's grid columns and the reference button.
Imports System.Windows.Forms
Imports cyretia.Utils5

''' <summary>
''' Answers each CAD request by asking for typed input; the answer comes back through the ByRef
''' parameter and replaces what the caller passed.
''' </summary>
Class TypedHelper
    Inherits CyreTiaHelper

    ''' <summary>
    ''' The current value is the box's default; text that isn't numeric, including the empty text of
    ''' a cancelled box, keeps it, so typing "abc" over 12.5 still gives 12.5.
    ''' </summary>
    Private Shared Function Ask(what As String, valor As Double) As Double
        Dim s = InputBox(what, "Plug-in", CStr(valor))
        Return If(IsNumeric(s), CDbl(s), valor)
    End Function

    Public Overrides Sub GetDistance(ByRef valor As Double)
        valor = Ask("Distance", valor)
    End Sub
    ''' <summary>
    ''' X and Y are asked in turn, and the pick always reports success.
    ''' </summary>
    Public Overrides Function PickPoint(ByRef valor As Ponto2D) As Boolean
        valor = New Ponto2D(Ask("X", valor.X), Ask("Y", valor.Y))
        Return True
    End Function
    Public Overrides Sub PickAngle(ByRef valor As Double)
        valor = Ask("Angle", valor)
    End Sub
    Public Overrides Sub GetStation(alignId As galrivioObjectId, ByRef sta As Double)
        sta = Ask("Station", sta)
    End Sub
    ''' <summary>
    ''' An empty name, as from a cancelled box, counts as Cancel.
    ''' </summary>
    Public Overrides Function PickObject(objtipo As ObjTipo, multi As Boolean, ByRef valor As Object) As DialogResult
        valor = InputBox("Object name", "Plug-in")
        Return If(valor = "", DialogResult.Cancel, DialogResult.OK)
    End Function
    Public Overrides Function GetNameOfObject(oid As Object) As String
        Return If(oid Is Nothing, "", oid.ToString())
    End Function
    Public Overrides Function GetDescrOfObject(oid As Object) As String
        Return ""
    End Function
    ''' <summary>
    ''' Integer division by 20 gives the part before the plus, and Mod gives the rest, formatted
    ''' with precisao decimals: 453.27 with precisao 2 gives "22+13.27".
    ''' </summary>
    Public Overrides Function ConvertStationWithEquation(oid As galrivioObjectId, sta As Double, precisao As Integer, formato As StationFormat, caracDecimal As CaractereSeparador, carcEstaca As CarctereEstaca) As String
        Return (sta \ 20) & "+" & (sta Mod 20).ToString("F" & precisao)
    End Function
End Class

Module Program
    Sub Main()
        Dim helper As New TypedHelper
        Dim form As New Form With {.Text = "Plug-in", .Width = 600, .Height = 300}
        Dim grid As New DataGridView2 With {.Dock = DockStyle.Fill}
        grid.Columns.Add(New DatagridViewDistColumn With {.HeaderText = "Distance", .Helper = helper})
        grid.Columns.Add(New DatagridViewStationColumn With {.HeaderText = "Station", .Helper = helper})
        grid.Columns.Add(New DataGridViewColourPickerColumn With {.HeaderText = "Colour"})
        Dim strip As New ToolStrip
        Dim model As New ToolStripButton("Reference")
        strip.Items.Add(model)
        ' The button is added beside the model once the strip is laid out.
        AddHandler form.Shown, Sub() RefEditor.AddRefButton(model)
        ' The strip is added after the grid so it is docked first along the top and the grid fills
        ' the rest.
        form.Controls.Add(grid)
        form.Controls.Add(strip)
        ' Runs the message loop until the form is closed.
        Application.Run(form)
    End Sub
End Module
