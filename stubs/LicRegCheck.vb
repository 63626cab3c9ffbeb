Option Strict Off
Option Explicit On

''' <summary>
''' STAND-IN for the maker's user-registration/licence check, which is not to be had. It always
''' refuses: no key, setting or date makes it pass. Sub Main then shows its registration message
''' and ends.
''' </summary>
Module LicenceStandIn
    ''' <summary>The registration check: 0 = not registered. This stand-in always returns 0.</summary>
    Public Function LicRegCheck() As Integer
        Return 0
    End Function
End Module
