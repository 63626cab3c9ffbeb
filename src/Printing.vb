Option Strict Off
Option Explicit On

''' <summary>Print and text output settings.</summary>
Module Printing
    ''' <summary>One line of a print table.</summary>
    Public Structure tprnTBL
        Public strLine As String
    End Structure

    ''' <summary>True while output goes to a text file chosen by the user.</summary>
    Public GBolTextFile As Boolean
    ''' <summary>The temporary output file that fstrGetPathName hands out otherwise.</summary>
    Public TempFileN As String
End Module
