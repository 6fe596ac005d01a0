''' <summary>
''' Helpers shared by the device commands and the settings text: byte and text conversions, and
''' the lookup of a tagged value such as "05: 300 &lt;open -&gt; close&gt;".
''' </summary>
Module common_mod

    ''' <summary>
    ''' Set to 1 by GetDataPosition when a tag is missing. Clear it before the lookups it reports on.
    ''' </summary>
    Public dataError As Byte

    ''' <summary>
    ''' The device number that the identity reply of PPV-RG2 carries.
    ''' </summary>
    Public Const PPVRG_DEVICE_NUMBER As UInt32 = 258

    Public Function GetDeviceName(ByVal deviceNumber As UInt32) As String
        If deviceNumber = PPVRG_DEVICE_NUMBER Then Return "PPV-RG2"
        Return "unknown device " & deviceNumber
    End Function

    ''' <summary>
    ''' Two decimal digits: 5 gives "05".
    ''' </summary>
    Public Function ConvertDecToDecStr(ByVal data As Byte) As String
        Return data.ToString("00")
    End Function

    ''' <summary>
    ''' Two hex digits: 44 gives "2C".
    ''' </summary>
    Public Function ConvertDecToStr(ByVal data As Byte) As String
        Return data.ToString("X2")
    End Function

    ''' <summary>
    ''' Two hex digits to their value: "2C" gives 44.
    ''' </summary>
    Public Function ConvertStrToDec(ByVal data As String) As Integer
        Return Convert.ToInt32(data, 16)
    End Function

    ''' <summary>
    ''' Four hex digits, low byte first, to their value: "2C01" gives 300.
    ''' </summary>
    Public Function Convert16StrToDec(ByVal data As String) As Integer
        Return ConvertStrToDec(data.Substring(0, 2)) + ConvertStrToDec(data.Substring(2, 2)) * 256
    End Function

    ''' <summary>
    ''' Where the value after "tag " begins, searching from start. A missing tag sets dataError and
    ''' gives the text's end, where the value is empty.
    ''' </summary>
    Public Function GetDataPosition(ByVal text As String, ByVal tag As String, ByVal start As Integer) As Integer
        Dim position As Integer = text.IndexOf(tag + " ", start)
        If position < 0 Then
            dataError = 1
            Return text.Length
        End If
        Return position + tag.Length + 1
    End Function

    ''' <summary>
    ''' The value's length: up to the " &lt;" before its comment, or the line's end.
    ''' </summary>
    Public Function GetDataLength(ByVal text As String, ByVal position As Integer) As Integer
        Dim lineEnd As Integer = text.IndexOfAny(vbCrLf.ToCharArray(), position)
        If lineEnd < 0 Then lineEnd = text.Length
        Dim comment As Integer = text.IndexOf(" <", position, lineEnd - position)
        If comment >= 0 Then Return comment - position
        Return lineEnd - position
    End Function

End Module
