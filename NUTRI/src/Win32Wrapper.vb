Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Shared helpers over kernel32 drive and volume queries, plus an activation code built from a
''' serial string.
''' </summary>
Public NotInheritable Class Win32Wrapper

    ''' <summary>
    ''' Return values of GetDriveType; compare its UInt32 result against these.
    ''' </summary>
    Public Const DRIVE_UNKNOWN As Integer = 0
    Public Const DRIVE_NO_ROOT_DIR = 1
    Public Const DRIVE_REMOVABLE = 2
    Public Const DRIVE_FIXED = 3
    Public Const DRIVE_REMOTE = 4
    Public Const DRIVE_CDROM = 5
    Public Const DRIVE_RAMDISK = 6

    ''' <summary>
    ''' Calls the ANSI entry point, so the root path is marshalled as an ANSI string.
    ''' </summary>
    Declare Function GetDriveType Lib "kernel32.dll" Alias "GetDriveTypeA" (ByVal lpRootPathName As String) As UInt32

    <DllImport("kernel32.dll")>
    Private Shared Function GetVolumeInformation(lpRootPathName As String, lpVolumeNameBuffer As StringBuilder, nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, lpFileSystemNameBuffer As StringBuilder, nFileSystemNameSize As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Returns the volume label of a root path, or an empty string if the API call fails.
    ''' </summary>
    Public Shared Function GetVolumeName(strRootPath As String) As String
        Dim VolumeNameBuffer As New StringBuilder(256)
        Dim FileSystemNameBuffer As New StringBuilder(256)
        Dim VolumeSerialNumber As Integer = 0
        Dim MaximumComponentLength As Integer = 0
        Dim FileSystemFlags As Integer = 0

        ' Each buffer's Capacity (256) is passed as its size, so the API writes no more than the
        ' buffer holds.
        Dim bResult As Boolean = Win32Wrapper.GetVolumeInformation(strRootPath, VolumeNameBuffer, VolumeNameBuffer.Capacity, VolumeSerialNumber, MaximumComponentLength, FileSystemFlags, FileSystemNameBuffer, FileSystemNameBuffer.Capacity)

        If bResult Then
            Return VolumeNameBuffer.ToString
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Returns five strings in a fixed order: label, file system name, serial number, maximum
    ''' component length and flags. All five stay empty when the call fails.
    ''' </summary>
    Public Shared Function GetInformations(strRootPath As String) As String()
        Dim VolumeNameBuffer As New StringBuilder(256)
        Dim FileSystemNameBuffer As New StringBuilder(256)
        Dim VolumeSerialNumber As Integer = 0
        Dim MaximumComponentLength As Integer = 0
        Dim FileSystemFlags As Integer = 0
        Dim Informations As String() = {"", "", "", "", ""}

        Dim bResult As Boolean = Win32Wrapper.GetVolumeInformation(strRootPath, VolumeNameBuffer, VolumeNameBuffer.Capacity, VolumeSerialNumber, MaximumComponentLength, FileSystemFlags, FileSystemNameBuffer, FileSystemNameBuffer.Capacity)
        If bResult Then
            Informations(0) = VolumeNameBuffer.ToString
            Informations(1) = FileSystemNameBuffer.ToString
            ' The serial is held in a signed Integer, so a high serial prints as a negative
            ' number.
            Informations(2) = VolumeSerialNumber.ToString
            Informations(3) = MaximumComponentLength.ToString
            Informations(4) = FileSystemFlags.ToString
        End If

        Return Informations

    End Function

    ''' <summary>
    ''' Splits the serial into left and right halves and returns "sum-difference-total". For
    ''' example, "1234" gives 12 and 34, so B=46, C=22 and E=46+22+146+0=214, which yields
    ''' "46-22-214".
    ''' </summary>
    Public Shared Function GetSerialActivation(Serial As String, Optional CodAggiuntivo As String = "0") As String
        Dim strSerialNumber As String = ""
        If (Serial = "") Then Return ""
        ' Len/2 is a Double that is rounded to even on assignment. A length of 5 gives 2, which
        ' skips the middle digit. A length of 7 gives 4, so the middle digit falls in both halves.
        Dim x As Integer = Len(Serial) / 2
        ' Converting the text to Int64 throws if a half is not numeric.
        Dim valSX As Int64 = Microsoft.VisualBasic.Left(Serial, x)
        Dim valDX As Int64 = Microsoft.VisualBasic.Right(Serial, x)
        Dim B = valSX + valDX
        Dim C = Math.Abs(valSX - valDX)
        Dim E = B + C + 146 + CLng(CodAggiuntivo)
        strSerialNumber = B.ToString & "-" & C.ToString & "-" & E.ToString
        Return strSerialNumber
    End Function

End Class
