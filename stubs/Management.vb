' Stand-in for System.Management (WMI) on builds that are not Windows. Mono's System.Management
' throws NotImplementedException, and a watcher's finalizer kills the process. This machine has
' no WMI device to ask: there are no disk instances, related objects or search results, and no
' USB events arrive, so the program takes its own "no serial" path. Only called members are here.
Namespace Global.System.Management

    Public Class ManagementBaseObject
        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Return Properties(propertyName).Value
            End Get
        End Property

        Public ReadOnly Property Properties(propertyName As String) As PropertyData
            Get
                Return New PropertyData()
            End Get
        End Property
    End Class

    Public NotInheritable Class PropertyData
        Public ReadOnly Property Value As Object
    End Class

    Public Class ManagementObject
        Inherits ManagementBaseObject

        Public Sub New()
        End Sub

        Public Sub New(path As String)
        End Sub

        Public Function GetRelated(relatedClass As String) As ManagementObjectCollection
            Return New ManagementObjectCollection()
        End Function
    End Class

    Public NotInheritable Class ManagementClass
        Inherits ManagementObject

        Public Sub New(path As String)
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            Return New ManagementObjectCollection()
        End Function
    End Class

    Public NotInheritable Class ManagementObjectCollection
        Inherits List(Of ManagementObject)
    End Class

    Public NotInheritable Class ManagementObjectSearcher
        Public Sub New(queryString As String)
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Return New ManagementObjectCollection()
        End Function
    End Class

    Public NotInheritable Class WqlEventQuery
        Public Sub New(queryOrEventClassName As String)
        End Sub
    End Class

    Public NotInheritable Class EventArrivedEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub EventArrivedEventHandler(sender As Object, e As EventArrivedEventArgs)

    Public NotInheritable Class ManagementEventWatcher
        Public Property Query As WqlEventQuery
        Public Event EventArrived As EventArrivedEventHandler

        Public Sub Start()
        End Sub
    End Class

End Namespace
