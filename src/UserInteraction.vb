''' <summary>
''' Hides every visible open form while the object lives, and on Dispose shows again those that were
''' visible at construction.
''' </summary>
Public Class UserInteraction
    Implements IDisposable

    Public Sub New()
        ' Each open form is recorded with its visibility; forms already hidden are recorded but
        ' left untouched and are not shown later.
        For Each e In Application.OpenForms
            _lisTa.Add(New FormVi With {.Form = e, .Visible = e.Visible})
            If e.Visible Then e.Hide()
        Next
    End Sub

    Private disposedValue As Boolean ' Para detectar chamadas redundantes
    Private ReadOnly _lisTa As New List(Of FormVi)
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the first Dispose(True) restores forms; later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                For Each e In _lisTa
                    If e.Visible Then
                        e.Form.Show()
                    End If
                Next
            End If
        End If
        Me.disposedValue = True
    End Sub


#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' NÃO ALTERE ESTE CÓDIGO. Coloque o código de limpeza na rotina Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private Structure FormVi
        Public Form As Form
        Public Visible As Boolean
    End Structure
#End Region

End Class
