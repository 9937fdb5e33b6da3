' Stand-in for the Windows Scripting Runtime (scrrun.dll, interop assembly Interop.Scripting): FileSystemObject.Drives
' with Drive.DriveLetter and Drive.ShareName, as FFedge and FFprep use them to turn \\server\share paths into drive
' letter paths. The drives are this machine's (System.IO.DriveInfo). Windows drives have a letter, and a network
' drive's ShareName is the share it is mapped to (WNetGetConnection). Under Mono the drives are mount points: they have
' no letter (DriveLetter ""), so no drive maps a share (ShareName Nothing) and UNC names stay as they are.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Scripting

    Public Class FileSystemObject
        Public ReadOnly Property Drives As Drives
            Get
                Return New Drives(DriveInfo.GetDrives().Select(Function(d) New Drive(d)))
            End Get
        End Property
    End Class

    Public Class Drives
        Implements IEnumerable
        Private ReadOnly list As List(Of Drive)

        Friend Sub New(items As IEnumerable(Of Drive))
            list = items.ToList()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Drive
        Private ReadOnly info As DriveInfo

        Friend Sub New(info As DriveInfo)
            Me.info = info
        End Sub

        ''' <summary>The letter of a "X:\" drive; "" for a mount point.</summary>
        Public ReadOnly Property DriveLetter As String
            Get
                Return If(info.Name.Length >= 2 AndAlso info.Name(1) = ":"c, info.Name.Substring(0, 1), "")
            End Get
        End Property

        ''' <summary>The \\server\share a lettered network drive is mapped to; Nothing for every other drive.</summary>
        Public ReadOnly Property ShareName As String
            Get
                If DriveLetter = "" OrElse info.DriveType <> DriveType.Network Then Return Nothing
                Dim remote As New StringBuilder(260)
                Return If(WNetGetConnection(DriveLetter & ":", remote, remote.Capacity) = 0, remote.ToString(), Nothing)
            End Get
        End Property

        <DllImport("mpr.dll", CharSet:=CharSet.Unicode)>
        Private Shared Function WNetGetConnection(localName As String, remoteName As StringBuilder, ByRef length As Integer) As Integer
        End Function
    End Class

End Namespace
