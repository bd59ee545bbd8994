' Stand-in for the FDNS Update installer (setup.exe on updates.example), which is not rebuilt here:
' run, it appends a line saying it ran to stubs/setup.log, and exits.
Imports System.Reflection

Module Setup
    Sub Main()
        Dim logFile As String = GetType(Setup).Assembly.GetCustomAttribute(Of AssemblyMetadataAttribute)().Value
        IO.File.AppendAllText(logFile, "setup.exe ran at " & Now.ToString("s") & vbLf)
    End Sub
End Module
