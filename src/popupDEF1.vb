Option Strict Off
Option Explicit On

''' <summary>The state of the popup menus: the chosen items, the cut flags and the clipboard.</summary>
Module popupDEF1
    Public popClass As tblMASTER
    Public popInClass As tblIN2020
    Public popCINDEX As Integer
    Public popRINDEX As Integer
    Public popLINDEX As Integer
    Public popTINDEX As Integer
    Public popJINDEX As Integer
    Public popSINDEX As Integer
    Public popSAINDEX As Integer
    Public popSENNO As Integer
    Public cutCFLG As Integer
    Public cutRFLG As Integer
    Public cutLFLG As Integer
    Public cutTFLG As Integer
    Public cutJFLG As Integer
    Public cutSFLG As Integer
    Public cutSAFLG As Integer
    ''' <summary>The class shown now in frmClassA.</summary>
    Public gcurPoint As Integer
End Module
