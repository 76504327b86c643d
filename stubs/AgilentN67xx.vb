' Stand-in for the instrument driver and the power supply behind it, which can't be had here.
' It holds only the members that src/Module1.vb calls. With Simulate=false in the option string
' the instrument's internal memory is the folder that the environment variable N67XX_MEMORY names.
Public Class AgilentN67xx

    Public ReadOnly Property Identity As New DriverIdentity
    Public ReadOnly Property DriverOperation As New DriverOperation
    Public ReadOnly Property Files As New InstrumentFiles
    Public ReadOnly Property Utility As New DriverUtility
    Public Property Initialized As Boolean

    Public Sub Initialize(ByVal ResourceName As String, ByVal IdQuery As Boolean, ByVal Reset As Boolean, ByVal OptionString As String)
        For Each setting As String In OptionString.Split(","c)
            Dim nameValue() As String = setting.Split("="c)
            If nameValue(0).Trim() = "Simulate" Then DriverOperation.Simulate = CBool(nameValue(1).Trim())
        Next
        If Not DriverOperation.Simulate Then
            Files.Memory = Environment.GetEnvironmentVariable("N67XX_MEMORY")
            If String.IsNullOrEmpty(Files.Memory) Then Throw New Exception("No instrument answers at " & ResourceName)
        End If
        Initialized = True
    End Sub

    Public Sub Close()
        Files.CloseFile()
        Initialized = False
    End Sub

End Class

Public Class DriverIdentity
    Public ReadOnly Property Identifier As String = "N67xxStandIn"
    Public ReadOnly Property Revision As String = "1.0"
    Public ReadOnly Property Description As String = "Stand-in for the instrument driver and power supply"
End Class

Public Class DriverOperation
    Public Property Simulate As Boolean
End Class

Public Class InstrumentFiles

    Friend Memory As String
    Private openFile As BinaryReader

    Public Function GetSize(ByVal FileName As String) As Integer
        Return CInt(New FileInfo(Path.Combine(Memory, FileName)).Length)
    End Function

    Public Function ReadFirst(ByVal FileName As String, ByRef Data() As Byte, ByVal Size As Integer) As Integer
        openFile = New BinaryReader(File.OpenRead(Path.Combine(Memory, FileName)))
        Return ReadNext(Data, Size)
    End Function

    Public Function ReadNext(ByRef Data() As Byte, ByVal Size As Integer) As Integer
        Data = openFile.ReadBytes(Size)
        Return Data.Length
    End Function

    Friend Sub CloseFile()
        If openFile IsNot Nothing Then openFile.Close()
        openFile = Nothing
    End Sub

End Class

Public Class DriverUtility

    ' The stand-in raises each failure as an exception at once (Module1 asks for QueryInstrStatus=true),
    ' so nothing is left queued and the error queue always reads as empty.
    Public Sub ErrorQuery(ByRef ErrorCode As Long, ByRef ErrorMessage As String)
        ErrorCode = 0
        ErrorMessage = "No error"
    End Sub

End Class
