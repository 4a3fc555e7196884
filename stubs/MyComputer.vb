' Stand-in for Visual Basic's My.Computer, which .NET on Linux lacks: only the member that
' Program.vb calls, the current user's application-data folder.
Namespace My.Computer.FileSystem
    Module SpecialDirectories
        Public ReadOnly CurrentUserApplicationData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    End Module
End Namespace
