' Replacement of the outside library Utils (module Utils.Utils), which no registry serves: the hex
' and string helpers that the program calls, each written from its callers.
Namespace Utils

    Public Module Utils

        ''' <summary>
        ''' Pads the text on the left with zeros up to the given length; longer text is kept whole.
        ''' </summary>
        Public Function LeftFillWithZeros(ByVal strValue As String, ByVal intLength As Integer) As String
            If strValue Is Nothing Then strValue = ""
            Return strValue.PadLeft(intLength, "0"c)
        End Function

        ''' <summary>
        ''' Reads hex text, with or without a "&amp;H" or "0x" prefix, as a number: the hex digits up
        ''' to the first other character, as Val does with &amp;H ("1." gives 1). No digits give 0.
        ''' </summary>
        Public Function HexStringToLong(ByVal strHex As String) As Long
            strHex = New String(StripHex(strHex).TakeWhile(Function(c) Uri.IsHexDigit(c)).ToArray())
            If strHex.Length = 0 Then Return 0
            Return Convert.ToInt64(strHex, 16)
        End Function

        ''' <summary>
        ''' One entry per bit of the hex text, four per digit: entry n is bit n of the number, so
        ''' "0001" sets entry 0 and "8000" sets entry 15.
        ''' </summary>
        Public Function HexStringToBoolArray(ByVal strHex As String) As Boolean()
            strHex = StripHex(strHex)
            Dim bits(strHex.Length * 4 - 1) As Boolean
            For i As Integer = 0 To strHex.Length - 1
                Dim nibble As Integer = Convert.ToInt32(strHex.Substring(strHex.Length - 1 - i, 1), 16)
                For b As Integer = 0 To 3
                    bits(i * 4 + b) = ((nibble >> b) And 1) = 1
                Next
            Next
            Return bits
        End Function

        ''' <summary>
        ''' True when the text is not empty and holds only hex digits.
        ''' </summary>
        Public Function IsHex(ByVal strValue As String) As Boolean
            If String.IsNullOrEmpty(strValue) Then Return False
            Return strValue.All(Function(c) Uri.IsHexDigit(c))
        End Function

        ''' <summary>
        ''' Puts the delimiter between each pair of hex digits: "A1B2C3" gives "A1-B2-C3".
        ''' </summary>
        Public Function InsertDelimToHexString(ByVal strDelim As String, ByVal strHex As String) As String
            If String.IsNullOrEmpty(strHex) Then Return ""
            Dim parts As New List(Of String)
            For i As Integer = 0 To strHex.Length - 1 Step 2
                parts.Add(strHex.Substring(i, Math.Min(2, strHex.Length - i)))
            Next
            Return String.Join(strDelim, parts)
        End Function

        ''' <summary>
        ''' Shows each character of a byte string as two hex digits, "0A1B", or "0A 1B" with spaces.
        ''' </summary>
        Public Function DisplayHexString(ByVal strData As String, ByVal blnSpaces As Boolean) As String
            Return String.Join(If(blnSpaces, " ", ""), HexBytes(strData, 0, 0))
        End Function

        ''' <summary>
        ''' Shows the characters of a byte string from the 0-based start as hex pairs joined by '-';
        ''' a length of 0 runs to the end, so (data, 0, 0) shows all of it.
        ''' </summary>
        Public Function DisplayHexString(ByVal strData As String, ByVal intStart As Integer, ByVal intLength As Integer) As String
            Return String.Join("-", HexBytes(strData, intStart, intLength))
        End Function

        ''' <summary>
        ''' One byte per character, the low byte of its code.
        ''' </summary>
        Public Function GetBytesFromString(ByVal strData As String) As Byte()
            If strData Is Nothing Then Return New Byte() {}
            Return strData.Select(Function(c) CByte(AscW(c) And &HFF)).ToArray()
        End Function

        ''' <summary>
        ''' Turns a list of numbers separated by commas or spaces into a byte string of two
        ''' characters each, high byte first: "1200" gives ChrW(4) &amp; ChrW(176). Hex values take
        ''' a "&amp;H" or "0x" prefix.
        ''' </summary>
        Public Function Convert2Values(ByVal strValues As String) As String
            Dim sb As New System.Text.StringBuilder
            For Each strItem As String In strValues.Split(New Char() {","c, " "c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim value As Integer
                If strItem.StartsWith("&H", StringComparison.OrdinalIgnoreCase) OrElse strItem.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then
                    value = CInt(HexStringToLong(strItem))
                Else
                    value = CInt(strItem)
                End If
                If value < 0 OrElse value > 65535 Then Throw New ArgumentOutOfRangeException("strValues", strItem & " is not a 16-bit value")
                sb.Append(ChrW(value >> 8)).Append(ChrW(value And &HFF))
            Next
            Return sb.ToString()
        End Function

        Private Function StripHex(ByVal strHex As String) As String
            If strHex Is Nothing Then Return ""
            strHex = strHex.Trim()
            If strHex.StartsWith("&H", StringComparison.OrdinalIgnoreCase) OrElse strHex.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then strHex = strHex.Substring(2)
            Return strHex
        End Function

        Private Function HexBytes(ByVal strData As String, ByVal intStart As Integer, ByVal intLength As Integer) As IEnumerable(Of String)
            If String.IsNullOrEmpty(strData) OrElse intStart >= strData.Length Then Return New String() {}
            If intLength <= 0 OrElse intStart + intLength > strData.Length Then intLength = strData.Length - intStart
            Return strData.Substring(intStart, intLength).Select(Function(c) (AscW(c) And &HFF).ToString("X2"))
        End Function

    End Module

End Namespace
