' Switches the current thread's culture and UI culture to a language for the lifetime of the
' object, and puts the saved ones back on Dispose. Construction and disposal must happen on the
' same thread, as in a Using block.
Imports System.Threading
Imports System.Globalization

Public NotInheritable Class MyCultureOverride : Implements IDisposable
    Dim prevCulture As CultureInfo = Nothing,
        prevUICulture As CultureInfo = Nothing
    Sub New(ByVal lang As String)
        prevCulture = Thread.CurrentThread.CurrentCulture
        prevUICulture = Thread.CurrentThread.CurrentUICulture
        ' "en" is widened to "en-US"; an unknown name throws here, before any culture has changed.
        Dim cultura As New CultureInfo(If(lang = "en", "en-US", lang))

        ' Each assignment fails independently and silently, so one culture may switch while the
        ' other does not.
        Try
            Thread.CurrentThread.CurrentCulture = cultura
        Catch
        End Try
        Try
            Thread.CurrentThread.CurrentUICulture = cultura
        Catch
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not prevCulture Is Nothing AndAlso Not prevUICulture Is Nothing Then
            Thread.CurrentThread.CurrentCulture = prevCulture
            Thread.CurrentThread.CurrentUICulture = prevUICulture
        End If
    End Sub
End Class
