' Stand-in, off Windows only, for the COM objects that Form1.getinst_Click asks for: the
' Scripting.FileSystemObject and the WMI service behind GetObject("winmgmts:..."). Its patch list
' is read from the text file that the WMI_PATCHES environment variable names, one patch a line:
' HotFixID, Description and InstalledOn as WMI gives them, separated by tabs; a line without an
' InstalledOn gives the null that WMI gives for it. Lines that start with "#" are comments. With
' the variable unset, or the file unreadable, ExecQuery throws, as an unreachable WMI does.

<Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject
End Class

Public Module WmiMoniker
    Public Function GetObject(ByVal PathName As String) As Object
        Return New WmiService
    End Function
End Module

Public Class WmiService
    Public Function ExecQuery(ByVal query As String) As Object
        Dim patches As New List(Of QuickFixEngineering)
        For Each line In IO.File.ReadAllLines(Environment.GetEnvironmentVariable("WMI_PATCHES"))
            If line.StartsWith("#") Then Continue For
            Dim fields = line.Split(vbTab)
            patches.Add(New QuickFixEngineering With {.HotFixID = fields(0), .Description = fields(1), .InstalledOn = If(fields.Length > 2, fields(2), CObj(DBNull.Value))})
        Next
        Return patches
    End Function
End Class

Public Class QuickFixEngineering
    Public HotFixID As String
    Public Description As String
    Public InstalledOn As Object
End Class
