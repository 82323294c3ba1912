' Stand-in for bass.dll and basscd.dll, the Windows DLLs that PellaVik calls to unlock the door of
' the optical drives. It knows one drive, the stand-in DVD writer of Management.vb, whose letter is
' the first character of that drive's name, and keeps the lock state of its door.
Module Bass

    Public Enum Bass_Device
        Device_Default = 0
    End Enum

    Public Class BASS_CD_INFO
        ''' <summary>The drive letter counted from A, so 3 is D.</summary>
        Public letter As Integer
    End Class

    Private DoorLocked As Boolean = False

    Public Function BASS_Init(ByVal Device As Integer, ByVal Freq As Integer, ByVal Flags As Bass_Device, ByVal Win As Integer, ByVal Clsid As Integer) As Boolean
        Return True
    End Function

    ''' <summary>Action 2 locks the door of drive 0 and 3 unlocks it; other drives do not exist.</summary>
    Public Function BASS_CD_Door(ByVal Drive As Integer, ByVal Action As Integer) As Boolean
        If Drive <> 0 Then Return False
        If Action = 2 Then DoorLocked = True
        If Action = 3 Then DoorLocked = False
        Return True
    End Function

    Public Function BASS_CD_Release(ByVal Drive As Integer) As Boolean
        Return Drive = 0
    End Function

    Public Function BASS_Stop() As Boolean
        Return True
    End Function

    Public Function BASS_Free() As Boolean
        Return True
    End Function

    Public Function BASS_CD_GetInfo(ByVal Drive As Integer, ByRef Info As BASS_CD_INFO) As Boolean
        If Drive <> 0 Then Return False
        Info.letter = Asc(UCase(Left(Global.System.Management.StandInDriveName, 1))) - 65
        Return True
    End Function

    Public Function BASS_CD_DoorIsLocked(ByVal Drive As Integer) As Integer
        If Drive = 0 And DoorLocked Then Return 1
        Return 0
    End Function

End Module
