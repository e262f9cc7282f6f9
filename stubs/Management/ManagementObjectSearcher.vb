Imports System.IO

' Stand-in for the one member of System.Management (WMI) the processors call that Mono 6.8 does not implement:
' ManagementObjectSearcher.Get throws NotImplementedException there. This answers the query UtilitiesProcessor sends,
' "Select * from Win32_Processor", from Linux's /proc/cpuinfo (one object a physical processor, with Name and
' MaxClockSpeed in MHz); any other query is refused. Processors references this project in place of System.Management.
Namespace System.Management

    ''' <summary>
    ''' Runs a WMI query (only Win32_Processor) on this machine.
    ''' </summary>
    Public Class ManagementObjectSearcher

        Private ReadOnly _queryString As String

        Public Sub New(queryString As String)
            _queryString = queryString
        End Sub

        ''' <summary>
        ''' The objects the query selects.
        ''' </summary>
        Public Function [Get]() As ManagementObjectCollection
            If Not _queryString.Trim().EndsWith("Win32_Processor", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("Only the Win32_Processor query is supported: " & _queryString)
            End If

            Dim processors As New Dictionary(Of String, ManagementObject)
            Dim current As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

            For Each line In File.ReadAllLines("/proc/cpuinfo").Concat({String.Empty})
                Dim colon As Integer = line.IndexOf(":"c)
                If colon > 0 Then
                    current(line.Substring(0, colon).Trim()) = line.Substring(colon + 1).Trim()
                ElseIf current.Count > 0 Then
                    Dim physicalId As String = If(current.ContainsKey("physical id"), current("physical id"), "0")
                    If Not processors.ContainsKey(physicalId) Then
                        Dim speed As Double = 0
                        If current.ContainsKey("cpu MHz") Then Double.TryParse(current("cpu MHz"), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, speed)
                        processors(physicalId) = New ManagementObject(New Dictionary(Of String, Object) From {
                            {"Name", If(current.ContainsKey("model name"), current("model name"), String.Empty)},
                            {"MaxClockSpeed", CUInt(Math.Round(speed))}})
                    End If
                    current.Clear()
                End If
            Next

            Return New ManagementObjectCollection(processors.Values.ToList())
        End Function

    End Class

    ''' <summary>
    ''' The objects a WMI query returned.
    ''' </summary>
    Public Class ManagementObjectCollection
        Implements IEnumerable(Of ManagementObject)

        Private ReadOnly _items As List(Of ManagementObject)

        Friend Sub New(items As List(Of ManagementObject))
            _items = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of ManagementObject) Implements IEnumerable(Of ManagementObject).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function _GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function

    End Class

    ''' <summary>
    ''' One WMI object: its properties by name.
    ''' </summary>
    Public Class ManagementObject

        Private ReadOnly _properties As Dictionary(Of String, Object)

        Friend Sub New(properties As Dictionary(Of String, Object))
            _properties = properties
        End Sub

        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Return _properties(propertyName)
            End Get
        End Property

    End Class

End Namespace
