' Stand-in for the Windows Scripting Runtime's FileSystemObject, which 009_PatientImport makes with
' CreateObject("Scripting.FileSystemObject"): there is no COM here. The members it calls, on System.IO.
Imports System.Runtime.InteropServices

Namespace Global.Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public NotInheritable Class FileSystemObject
        Public Function FolderExists(ByVal folder As String) As Boolean
            Return System.IO.Directory.Exists(folder)
        End Function

        ''' <summary>Moves a file; the destination must not exist.</summary>
        Public Sub MoveFile(ByVal source As String, ByVal destination As String)
            System.IO.File.Move(source, destination)
        End Sub
    End Class

End Namespace
