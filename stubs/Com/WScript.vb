' Stand-in for the Windows Script Host shell reached by CreateObject("WScript.Shell") (the options
' make a "Send To" shortcut to the program). There are no .lnk shortcuts here: a special folder is
' a folder of that name in the user's application data folder, and a saved shortcut is a text file
' of its settings, one "Name=value" a line.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace WScript

    <ProgId("WScript.Shell")>
    Public Class Shell

        Public ReadOnly Property SpecialFolders(ByVal name As String) As String
            Get
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), name)
            End Get
        End Property

        Public Function CreateShortcut(ByVal PathLink As String) As WshShortcut
            Return New WshShortcut With {.FullName = PathLink}
        End Function

    End Class

    Public Class WshShortcut

        Public Property FullName As String
        Public Property TargetPath As String
        Public Property Arguments As String
        Public Property WorkingDirectory As String
        Public Property WindowStyle As Integer
        Public Property IconLocation As String

        ' The caller joins the folder and the name with "\".
        Public Sub Save()
            Dim link As String = FullName.Replace("\"c, Path.DirectorySeparatorChar)
            Directory.CreateDirectory(Path.GetDirectoryName(link))
            File.WriteAllLines(link, {"TargetPath=" & TargetPath, "Arguments=" & Arguments, "WorkingDirectory=" & WorkingDirectory, "WindowStyle=" & WindowStyle, "IconLocation=" & IconLocation})
        End Sub

    End Class

End Namespace
