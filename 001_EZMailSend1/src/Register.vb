' STAND-IN: the vendor's registration key check is not part of these sources. IsRegistered stands
' in for it and refuses every name and serial; no key, setting or start passes it. ValidKeyFormat
' checks only the serial's shape, for real.
Imports System.Text.RegularExpressions

Public Module Register

    ''' <summary>
    ''' True for a serial shaped like "0000-0000-0000-0000-00" (groups of 4-4-4-4-2 letters or
    ''' digits), except that all-zero default, which marks an unregistered copy.
    ''' </summary>
    Public Function ValidKeyFormat(ByVal sSerial As String, ByVal b As Boolean) As Boolean
        sSerial = SuperTrim(sSerial)
        Return Regex.IsMatch(sSerial, "^[A-Za-z0-9]{4}(-[A-Za-z0-9]{4}){3}-[A-Za-z0-9]{2}$") And sSerial <> "0000-0000-0000-0000-00"
    End Function

    ''' <summary>
    ''' Stand-in for the vendor's check of a name and serial pair: it refuses every pair.
    ''' </summary>
    Public Function IsRegistered(ByVal sName As String, ByVal sSerial As String, ByVal b As Boolean) As Boolean
        Return False
    End Function

End Module
