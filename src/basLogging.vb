' Holds three module-wide dynamic arrays of Printing.tprnTBL, each Nothing until assigned or
' ReDim'd.
Option Strict Off
Option Explicit On
Module basLogging
	Public WKPrnTable() As Printing.tprnTBL
	Public WKPrnTableC() As Printing.tprnTBL
	Public WKPrnTableT() As Printing.tprnTBL
End Module
