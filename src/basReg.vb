Option Strict Off
Option Explicit On

''' <summary>Start-up settings from the registry, and file checks.</summary>
Module basReg
    ''' <summary>True when path names an existing file.</summary>
    Public Function FileExists(ByVal strPath As String) As Boolean
        Return strPath <> "" AndAlso System.IO.File.Exists(strPath)
    End Function

    ''' <summary>
    ''' Reads the last file (gstrLastFile); intSEL 0 also loads the recent-file list into the File
    ''' menu.
    ''' </summary>
    Public Sub subGetReg(ByVal intSEL As Integer)
        gstrLastFile = GetSetting("rensaTorT", "USER", "LastFile", "")
        If intSEL = 0 Then subGetRecentFiles()
    End Sub
End Module
