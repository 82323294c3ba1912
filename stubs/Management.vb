' Stand-in for WMI (System.Management), which Mono does not implement. It answers the
' Win32_CDROMDrive query of ShowPanel7 with one stand-in DVD writer. Mono reads no drive letters,
' so that drive is the folder StandInDriveName in the program folder; the tool stand-ins
' dvd+rw-mediainfo.exe and growisofs.exe (stubs/Tools) treat that folder as the disc.
Namespace Global.System.Management

    Public Module StandInDrive
        Public Const StandInDriveName As String = "dv"
    End Module

    Public Class ManagementObjectSearcher
        Private ReadOnly QueryString As String

        Public Sub New(ByVal queryString As String)
            Me.QueryString = queryString
        End Sub

        Public Function [Get]() As ManagementObject()
            If InStr(QueryString, "Win32_CDROMDrive", CompareMethod.Text) = 0 Then Return New ManagementObject() {}
            Dim Drive As New ManagementObject
            Drive.Properties("Drive") = StandInDriveName
            Drive.Properties("Name") = "Stand-in DVD Writer"
            Return New ManagementObject() {Drive}
        End Function
    End Class

    Public Class ManagementObject
        Friend ReadOnly Properties As New Collections.Generic.Dictionary(Of String, Object)

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Return Properties(propertyName)
            End Get
        End Property
    End Class

End Namespace
