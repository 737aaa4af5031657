Imports System.Reflection

''' <summary>Reaches a form's private parts and answers the modal dialogs a test opens.</summary>
Friend Module TestUtil
    Const Todos As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Function Privado(obj As Object, nome As String) As Object
        Dim p = obj.GetType().GetProperty(nome, Todos)
        Return If(p IsNot Nothing, p.GetValue(obj), obj.GetType().GetField(nome, Todos).GetValue(obj))
    End Function

    Function Invoca(obj As Object, metodo As String, ParamArray args As Object()) As Object
        Return obj.GetType().GetMethod(metodo, Todos).Invoke(obj, args)
    End Function

    ''' <summary>
    ''' Runs acao on the form of type T once it shows inside the modal loop the caller opens next.
    ''' Any form still open after 15 s is closed, so a wrong dialog fails the test instead of
    ''' hanging it.
    ''' </summary>
    Sub QuandoAbrir(Of T As Form)(acao As Action(Of T))
        Dim timer As New Timer With {.Interval = 100}
        Dim ticks = 0
        AddHandler timer.Tick, Sub()
                                   ticks += 1
                                   Dim f = Application.OpenForms.OfType(Of T).LastOrDefault()
                                   If f IsNot Nothing AndAlso f.Visible Then
                                       timer.Stop()
                                       acao(f)
                                   ElseIf ticks > 150 Then
                                       timer.Stop()
                                       For Each aberto In Application.OpenForms.Cast(Of Form).ToList()
                                           aberto.Close()
                                       Next
                                   End If
                               End Sub
        timer.Start()
    End Sub

    Sub Espera(segundos As Double)
        Dim fim = Now.AddSeconds(segundos)
        While Now < fim
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Module
