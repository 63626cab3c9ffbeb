Option Strict Off
Option Explicit On

''' <summary>State of the manual correction (手直し) views.</summary>
Module TENAOSI
    ''' <summary>
    ''' These three tables are of the same type as gintKihon, the pattern that subiddOptSet decodes.
    ''' </summary>
    Public TenaARI As OptionTable
    Public TenaWK1 As OptionTable
    Public Tenawk2 As OptionTable
    ''' <summary>
    ''' It is declared without bounds, so it is Nothing until a ReDim sizes it.
    ''' </summary>
    Public TenatblV() As Integer
    Public TenaFLG As Integer
    Public TenaAflg As Integer
    Public TenaVFLGC As Integer
    Public TenaVFLGR As Integer
    Public TenaVFLGL As Integer
    Public TenaVFLGT As Integer
End Module
