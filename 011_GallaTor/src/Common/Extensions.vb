#If CODE_ANALYSIS Then
Imports System.Diagnostics.CodeAnalysis
#End If
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports GallaTor.Objets.Core
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

''' <summary>
''' Contient l'ensemble des extensions pour les objets standard de la bibliothèque .NET.
''' </summary>
''' <remarks>
''' Cette cible se divise en plusieurs parties :
'''  - la partie gérant les formats de texte (mélange de majuscules et minuscules) et les chaînes de caractères au format special (à rallonge, hexadécimal, XML, eMail, ...)
'''  - la partie gérant les formats de nombres (limitation de décimales, de format, ...) et les calculs pour les corrections de nombre trop développés (arrondi), ...
'''  - la partie gérant les refontes de méthodes tels que ToString, ...
''' </remarks>
Namespace GallaTor.Common

    ''' <summary>
    ''' Extension methods for formatting, rounding, day-count dates, reflection and folder handling.
    ''' The current culture is used unless a method name says Invariant.
    ''' </summary>
    Public Module Extensions

#Region "Format text strings"
        <Extension()>
        Public Function ToTitleCase(sText As String) As String

            If sText Is Nothing Then Throw New System.ArgumentNullException(NameOf(sText))

            ' Lowercases first because TextInfo.ToTitleCase leaves words that are entirely
            ' uppercase unchanged. So "JEAN DUPONT" becomes "Jean Dupont".
            Dim textInfo As TextInfo
            textInfo = CultureInfo.CurrentCulture.TextInfo

            Return textInfo.ToTitleCase(sText.ToLower(CultureInfo.CurrentCulture))

        End Function

        <Extension()>
        Public Function ToFormat(format As String, ParamArray args As Object()) As String

            Dim ss As String
            ss = String.Format(CultureInfo.CurrentCulture, format, args)
            ' VB strings have no escapes, so the two-character sequences \n and \t are turned into
            ' a new line and a tab. This runs after formatting, so arguments containing them are
            ' converted as well.
            ss = ss.Replace("\n", Environment.NewLine)
            ss = ss.Replace("\t", Char.ConvertFromUtf32(9))

            Return ss

        End Function
        <Extension()>
        Public Function ToFormatInvariant(format As String, ParamArray args As Object()) As String

            ' Same as ToFormat but culture-independent. This module uses it to build format
            ' specifiers such as "N2".
            Dim ss As String
            ss = String.Format(CultureInfo.InvariantCulture, format, args)
            ss = ss.Replace("\n", Environment.NewLine)
            ss = ss.Replace("\t", Char.ConvertFromUtf32(9))

            Return ss

        End Function

        ''' <summary>
        ''' Fonction permettant de vérifier la longueur d'une chaîne de caractère et de la limiter ou de la compléter.
        ''' </summary>
        ''' <param name="sText"></param>
        ''' <param name="nbCar"></param>
        ''' <param name="fillCaracter"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Public Function ToLimitedString(sText As String, nbCar As Integer, fillCaracter As Char) As String

            If String.IsNullOrEmpty(sText) Then sText = String.Empty
            Dim ss As String

            ' The text is trimmed before measuring. Nothing or empty input becomes nbCar fill
            ' characters. Example: " abc " with 5 and '*' gives "abc**". A negative nbCar makes
            ' PadRight raise ArgumentOutOfRangeException.
            ss = sText.Trim()

            ' Suppression de la longueur
            If ss.Length <= nbCar Then
                ss = ss.PadRight(nbCar, fillCaracter)
            Else
                ss = ss.Substring(0, nbCar)
            End If

            Return ss

        End Function

        ''' <summary>
        ''' Convertit un texte en sa forme Departement.
        ''' </summary>
        ''' <param name="num"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Public Function ToDepartement(num As String) As Objets.References.Departement

            If String.IsNullOrEmpty(num) Then Return Objets.References.Departement.NonDefini
            num = num.Trim()

            ' Only the first two characters are read, so "75012" gives 75. Text whose first two
            ' characters are not a number, such as "2A", gives NonDefini.
            If num.Length < 2 Then Return Objets.References.Departement.NonDefini
            Dim code As Integer
            If Integer.TryParse(num.Substring(0, 2), code) = False Then Return Objets.References.Departement.NonDefini

            ' Codes above 95 are cast from 0.
            Return CType(If(code <= 95, code, 0), Objets.References.Departement)

        End Function

        ''' <summary>
        ''' Extension permettant de calculer le modulo du contenu d'une chaîne de caractères.
        ''' </summary>
        ''' <param name="sText"></param>
        ''' <param name="modulo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Public Function ToModulo(sText As String, modulo As Integer) As Integer

            If sText Is Nothing Then Throw New System.ArgumentNullException(NameOf(sText))

            ' mise en mémoire du texte dans une file FIFO
            Dim file As New Queue(Of Char)

            ' Computes the remainder of a digit string too long for Integer. Digits are taken in
            ' chunks of at most nine, so each chunk always fits in Integer. The remainder of each
            ' chunk becomes the first digits of the next one. Worked example: "12345678901" mod 7
            ' parses 123456789 mod 7 = 1, then "1" + "01" = 101, and 101 mod 7 = 3. An empty or
            ' blank string returns 0, and a modulo of 0 raises DivideByZeroException.
            For Each caractere As Char In sText.Trim().ToCharArray()

                If Char.IsNumber(caractere) = True Then

                    file.Enqueue(caractere)

                Else

                    ' Only digits are accepted. Any other character, including an inner space or a
                    ' sign, raises OverflowException; surrounding spaces are trimmed first.
                    Throw New System.OverflowException(ToFormatInvariant(My.Resources.GallaTor_Common.ToModulo_OverflowException, sText, modulo))

                End If

            Next

            Dim result As Integer

            ' Bloc de variables à part
            Dim buffer As StringBuilder
            buffer = New StringBuilder()

            ' Début du traitement
            Do While file.Count > 0

                buffer.Append(file.Dequeue())

                ' A chunk is reduced when it reaches nine characters or when the queue runs out,
                ' so the last and possibly shorter chunk is still reduced.
                If buffer.Length = 9 Or file.Count = 0 Then

                    Dim ss As String
                    ss = buffer.ToString()
                    result = Integer.Parse(ss, CultureInfo.InvariantCulture) Mod modulo

                    ' Leave before rebuilding the buffer so that the result holds the final
                    ' remainder and not the carried prefix.
                    If file.Count = 0 Then Exit Do

                    ' The remainder is written back as text and the next digits are appended after
                    ' it, which is the same as remainder * 10^k + next digits.
                    ss = result.ToNumberInvariantString()

                    buffer.Clear()
                    buffer.Append(ss)

                End If

            Loop

            Return result

        End Function

        ''' <summary>
        ''' Convertit un texte classique sous dot net en flux de sortie en hexadéciaml.
        ''' </summary>
        ''' <param name="sText"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Public Function ToHexString(sText As String) As String

            Dim bytes As Byte()
            ' Encoding.Default is the system ANSI code page on .NET Framework, so the bytes depend
            ' on the machine. The output is dash-separated, such as "41-42", unlike the Byte()
            ' overload.
            bytes = System.Text.Encoding.[Default].GetBytes(sText)

            Return BitConverter.ToString(bytes)

        End Function

        ''' <summary>
        ''' Suppression des caractères de fin de ligne
        ''' </summary>
        ''' <param name="sText"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Public Function ToPrintString(sText As String) As String

            If sText Is Nothing Then Throw New System.ArgumentNullException(NameOf(sText))

            ' Only line feeds are removed; carriage returns stay, so "a" CrLf "b" becomes "a" Cr
            ' "b".
            Return sText.Replace(Char.ConvertFromUtf32(10), "")

        End Function

        ''' <summary>
        ''' Converts the specified wildcard pattern to a regular expression pattern.
        ''' </summary>
        ''' <param name="sText">The wildcard pattern to convert.</param>
        ''' <returns>A regular expression pattern that is equivalent to the
        ''' specified wildcard pattern.</returns>
        <Extension()>
        Public Function FilePatternToRegex(sText As String) As Regex

            If sText Is Nothing Then Throw New System.ArgumentNullException(NameOf(sText))

            Return Convert(sText)

        End Function

        ''' <summary>
        ''' Converts the specified wildcard pattern to a regular expression pattern.
        ''' </summary>
        ''' <param name="pattern">The wildcard pattern to convert.  Syntax:
        '''   xxx    Matching "beginning with xxx" works
        '''   .xxx   Matching "ending with .xxx" works
        '''   xxx.xxx Exact matching works (name and extension).</param>
        ''' <returns>A regular expression pattern that is equivalent to the
        ''' specified wildcard pattern.</returns>
        Private Function Convert(pattern As String) As Regex

            ' Builds a case-insensitive regex anchored at both ends from a file name pattern where
            ' "*" is any run of characters and "?" is one character. Spaces around the pattern are
            ' trimmed first.
            If pattern Is Nothing Then Throw New System.ArgumentNullException(NameOf(pattern))

            ' Replace each "*" by ".*" and each "?" by "."
            Dim regexQuestion As New Regex("\?", RegexOptions.Compiled)
            Dim regexBadFileName As New Regex("[\/:<>|""]", RegexOptions.Compiled)
            ' Matches names with at least one character, a dot, and an extension with no dot.
            ' Group 1 holds the extension, so ".txt" alone counts as having no extension.
            Dim regexGoodFileName As New Regex("^\s*.+\.([^\.]+)\s*$", RegexOptions.Compiled)

            pattern = pattern.Trim()

            If pattern.Length = 0 Then Throw New ArgumentException(My.Resources.GallaTor_Common.Convert_PatternIsEmpty)
            ' Rejects /, :, <, >, | and the double quote. An empty or blank pattern has already
            ' raised ArgumentException.
            If regexBadFileName.IsMatch(pattern) = True Then Throw New ArgumentException(My.Resources.GallaTor_Common.Convert_PatternContainsIllegalCharacters)
            Dim hasExtension As Boolean
            hasExtension = regexGoodFileName.IsMatch(pattern)

            Dim hasWildCardInExtension As Boolean = False
            ' Any "?" anywhere in the pattern turns off the extension suffix below.
            If regexQuestion.IsMatch(pattern) = True Then
                hasWildCardInExtension = True
            Else
                If hasExtension = True Then
                    ' With a three-letter extension, "[^.]*" is appended later, so "*.htm" also
                    ' matches "a.html" but not "a.htm.bak".
                    If regexGoodFileName.Match(pattern).Groups(1).Length = 3 Then
                        hasWildCardInExtension = False
                    Else
                        hasWildCardInExtension = True
                    End If
                End If
            End If
            Dim result As String
            ' Escaping first turns "*" into "\*" and "?" into "\?". The two replacements below
            ' then restore them as ".*" and "."; every other character stays literal.
            result = Regex.Escape(pattern)
            result = "^" & Regex.Replace(result, "\\\*", ".*")
            result = Regex.Replace(result, "\\\?", ".")
            ' A pattern with no extension gets no suffix, so "abc" matches only the name "abc",
            ' ignoring case.
            If hasWildCardInExtension = False AndAlso hasExtension = True Then
                result += "[^.]*"
            End If
            result += "$"

            Return New Regex(result, RegexOptions.IgnoreCase Or RegexOptions.Compiled)

        End Function

        ''' <summary>
        ''' Extension permettant de convertir une chaine de connexition en dictionnaire de connexion.
        ''' </summary>
        ''' <param name="sCnxString"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Public Function ParseConnectionString(sCnxString As String) As Dictionary(Of String, String)

            If sCnxString Is Nothing Then Throw New System.ArgumentNullException(NameOf(sCnxString))

            ' Déclaration de la collection qui sera retournée
            Dim result As New Dictionary(Of String, String)

            ' Constitution de la chaîne de recherche
            Dim cnxList() As String
            ' Splits on ";" and then on "=". Keys and values are kept untrimmed and case as
            ' written. A repeated key raises ArgumentException from Dictionary.Add, and so does a
            ' second empty segment, such as two trailing ";".
            cnxList = sCnxString.Split(";"c)

            ' Analyse de la chaîne de recherche
            For Each uneCnx In cnxList

                ' Découpage de la ligne en deux parties
                Dim maLigne() As String
                maLigne = uneCnx.Split("="c)

                If maLigne.Length = 2 Then

                    result.Add(maLigne(0), maLigne(1))

                Else

                    ' A value that contains "=" is rebuilt from its pieces: "Password=a=b" gives
                    ' key "Password" and value "a=b". A segment with no "=" gets an empty value.
                    Dim bufferString As New StringBuilder

                    For i As Integer = 1 To maLigne.Length - 1

                        If i = 1 Then

                            bufferString.Append(maLigne(i))

                        Else

                            bufferString.Append("=" & maLigne(i))

                        End If

                    Next

                    result.Add(maLigne(0), bufferString.ToString())

                End If

            Next

            ' Mise à jour de la chaîne de connexion
            Return result

        End Function

#End Region

#Region "Format decimal numbers"
        <Extension()>
        Public Function ToCurrencyString(dNum As Decimal, nbDecimales As Integer) As String

            Dim format As String
            ' The format uses the current culture's currency symbol and separators.
            format = ToFormatInvariant("C{0}", nbDecimales)

            Return dNum.ToString(format, CultureInfo.CurrentCulture)

        End Function
        <Extension()>
        Public Function ToNumberString(dNum As Decimal, nbDecimales As Integer) As String

            Dim format As String
            format = ToFormatInvariant("N{0}", nbDecimales)

            Return dNum.ToString(format, CultureInfo.CurrentCulture)

        End Function
        <Extension()>
        Public Function ToNumberInvariantString(dNum As Decimal, nbDecimales As Integer) As String

            Dim format As String
            format = ToFormatInvariant("N{0}", nbDecimales)

            Return dNum.ToString(format, CultureInfo.InvariantCulture)

        End Function
        <Extension()>
        Public Function ToNumberInvariantStringWithoutThousandSeparator(dNum As Decimal, nbDecimales As Integer) As String

            Dim format As String
            format = ToFormatInvariant("N{0}", nbDecimales)

            ' Invariant formatting uses "," only as the group separator and "." as the decimal
            ' point. Example: 1234.5 with 2 gives "1,234.50", then "1234.50".
            Return dNum.ToString(format, CultureInfo.InvariantCulture).Replace(",", String.Empty)

        End Function
        <Extension()>
        Public Function ToPourcentString(dNum As Decimal, nbDecimales As Integer) As String

            Dim format As String
            ' The "P" format multiplies by 100: 0.125 with 1 decimal shows 12.5 with the current
            ' culture's percent sign.
            format = ToFormatInvariant("P{0}", nbDecimales)

            Return dNum.ToString(format, CultureInfo.CurrentCulture)

        End Function
        <Extension()>
        Public Function ToCustomString(dNum As Decimal, format As String) As String
            Return dNum.ToString(format, CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' Rounds to a whole number with the same midpoint handling as the two-argument overload.
        ''' </summary>
        <Extension()>
        Public Function Arrondi(number As Decimal) As Decimal

            Return Arrondi(number, 0)

        End Function

        ''' <summary>
        ''' Limite un nombre décimal à l'arrondi souhaité.
        ''' </summary>
        ''' <param name="number">nombre décimal qui doit être arrondi</param>
        ''' <param name="nbDecimales">nombre désiré de décimales</param>
        ''' <returns>Un nombre décimal.</returns>
        ''' <remarks>
        ''' <example>
        ''' Ex 1.
        ''' textBox1.Text = Arrondi(1.2345m, 2)
        ''' </example>
        ''' </remarks>
        <Extension()>
        Public Function Arrondi(number As Decimal, nbDecimales As Integer) As Decimal

            Dim sBuffer As Decimal
            ' The fraction is scaled so that the digit to round on sits just after the decimal
            ' point. Example: 2.5 with 0 decimals gives 0.5, with fraction "5".
            sBuffer = (number - Decimal.Truncate(number)) * CDec(10 ^ nbDecimales)
            Dim maData() As String
            ' Invariant formatting always uses "." for the decimal point, so the split separates
            ' the integer part from the fraction.
            maData = sBuffer.ToString(CultureInfo.InvariantCulture).Replace(".", ",").Split(","c)

            ' A fraction of exactly "5", trailing zeros aside, is a midpoint. A tenth of a unit
            ' is added before Math.Round, so the tie goes up instead of to the even value.
            ' Example: 2.5 with 0 decimals gives Math.Round(2.6) = 3, where Math.Round(2.5)
            ' alone gives 2.
            If maData.Length > 1 AndAlso maData(1).Trim().TrimEnd("0"c) = "5" Then

                Return Math.Round(number + 0.1D / CDec(10 ^ nbDecimales), nbDecimales)

            Else

                ' Values that are not an exact one-digit midpoint use decimal rounding, whose
                ' default mode is to even.
                Return Math.Round(number, nbDecimales)

            End If

        End Function

        <Extension()>
        Public Function NombreDecimales(number As Decimal) As Integer

            Dim buffer As String

            ' Decimal keeps its scale in ToString, so trailing zeros are trimmed before counting:
            ' 1.2500 gives "1.25", which is 2 decimals.
            buffer = number.ToString(CultureInfo.InvariantCulture).TrimEnd("0"c)

            Dim pos As Integer
            pos = buffer.IndexOf(".", StringComparison.OrdinalIgnoreCase)

            If pos < 0 Then Return 0

            Return buffer.Length - pos - 1

        End Function


        ''' <summary>
        ''' Permet de supprimer les zéros inutiles
        ''' </summary>
        ''' <param name="number"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Public Function TrimUnnecessaryZeros(number As Decimal) As Decimal

            Dim buffer As String
            buffer = number.ToString(CultureInfo.InvariantCulture)
            Dim result As Decimal
            result = number

            ' Trimming only when a point is present keeps integers intact; "100" would otherwise
            ' become "1". Example: 1.500 gives 1.5 and 2.000 gives 2.
            If buffer.Contains(".") = True Then
                buffer = buffer.TrimEnd("0"c)
                buffer = buffer.TrimEnd("."c)
                If Decimal.TryParse(buffer, NumberStyles.Any, CultureInfo.InvariantCulture, result) = False Then
                    Throw New System.InvalidOperationException(ToFormatInvariant(My.Resources.GallaTor_Common.TrimUnnecessaryZeros_InvalidOprerationException, number, buffer))
                End If
            End If

            Return result

        End Function

        ' ToString(Co, Ch)

        <Extension()>
        Public Function ToCurrencyString(sNum As Single, nbDecimales As Integer) As String

            Dim format As String
            format = ToFormatInvariant("C{0}", nbDecimales)

            Return sNum.ToString(format, CultureInfo.CurrentCulture)

        End Function
        <Extension()>
        Public Function ToNumberString(sNum As Single, nbDecimales As Integer) As String

            Dim format As String = ToFormatInvariant("N{0}", nbDecimales)

            Return sNum.ToString(format, CultureInfo.CurrentCulture)

        End Function
        <Extension()>
        Public Function ToPourcentString(sNum As Single, nbDecimales As Integer) As String

            Dim format As String
            format = ToFormatInvariant("P{0}", nbDecimales)

            Return sNum.ToString(format, CultureInfo.CurrentCulture)

        End Function
        <Extension()>
        Public Function ToCustomString(sNum As Single, format As String) As String
            Return sNum.ToString(format, CultureInfo.CurrentCulture)
        End Function

        ' ToOracleDate

        <Extension()>
        Public Function ToOracleDate(sNum As Single, returnNullIfZero As Boolean) As DateTime
            If sNum = 0 And returnNullIfZero Then Return Nothing
            Dim result = New Date(1, 1, 1)
            Return result.AddDays(sNum).AddDays(-1)
        End Function

        ' ToDouble

        <Extension()>
        Public Function ToDouble(sNum As Single) As Double
            Return System.Convert.ToDouble(sNum)
        End Function

        <Extension()>
        Public Function ToDouble(sValues As Single()) As Double()

            If sValues Is Nothing Then Throw New System.ArgumentNullException(NameOf(sValues))

            Dim result As New List(Of Double)

            ' Each Single is widened to Double with no loss; an empty array gives an empty array.
            For i As Integer = 0 To sValues.Length - 1
                result.Add(sValues(i))
            Next

            Return result.ToArray()

        End Function

        ' ToString(Co, Ch)

        <Extension()>
        Public Function ToCurrencyString(dNum As Double, nbDecimales As Integer) As String

            Dim format As String
            format = ToFormatInvariant("C{0}", nbDecimales)

            Return dNum.ToString(format, CultureInfo.CurrentCulture)

        End Function
        <Extension()>
        Public Function ToNumberString(dNum As Double, nbDecimales As Integer) As String

            Dim format As String
            format = ToFormatInvariant("N{0}", nbDecimales)

            Return dNum.ToString(format, CultureInfo.CurrentCulture)

        End Function
        <Extension()>
        Public Function ToPourcentString(dNum As Double, nbDecimales As Integer) As String

            Dim format As String
            format = ToFormatInvariant("P{0}", nbDecimales)

            Return dNum.ToString(format, CultureInfo.CurrentCulture)

        End Function

        <Extension()>
        Public Function ToCustomString(dNum As Double, format As String) As String
            Return dNum.ToString(format, CultureInfo.CurrentCulture)
        End Function

        ' ToOracleDate

        <Extension()>
        Public Function ToOracleDate(dNum As Double, returnNullIfZero As Boolean) As DateTime
            If dNum = 0 And returnNullIfZero Then Return Nothing
            Dim result = New Date(1, 1, 1)
            Return result.AddDays(dNum).AddDays(-1)
        End Function

        ' ToSingle

        <Extension()>
        Public Function ToSingle(sNum As Double) As Single
            Return System.Convert.ToSingle(sNum)
        End Function

        ' ToString(Co, Ch)

        <Extension()>
        Public Function ToNumberString(bNum As Byte) As String
            Return bNum.ToString("N0", CultureInfo.CurrentCulture)
        End Function
        <Extension()>
        Public Function ToNumberFixedString(bNum As Byte, nb As Integer) As String
            Dim format As String
            ' "D" pads with leading zeros up to nb digits: 7 with 3 gives "007".
            format = ToFormatInvariant("D{0}", nb)
            Return bNum.ToString(format, CultureInfo.CurrentCulture)
        End Function
        <Extension()>
        Public Function ToCustomString(bNum As Byte, format As String) As String
            Return bNum.ToString(format, CultureInfo.CurrentCulture)
        End Function

        ' Format Hexa

        <Extension()>
        Public Function ToHexString(bNum As Byte, nb As Integer) As String

            Dim format As String
            ' "X" gives uppercase hex padded to nb digits: 10 with 2 gives "0A".
            format = ToFormatInvariant("X{0}", nb)

            Return bNum.ToString(format, CultureInfo.InvariantCulture)

        End Function

        ' Format chiffres romains

        <Extension()>
        Public Function ToChiffresRomains(bNum As Byte) As String
            Return ToChiffresRomains(CType(bNum, Integer))
        End Function

        ''' <summary>
        ''' Byte array to hex.
        ''' </summary>
        ''' <param name="bArray">The byte array.</param>
        ''' <returns>A <see cref="System.String"/> that represents the given array in hexadecimal values.</returns>
        <Extension()>
        Public Function ToHexString(bArray As Byte()) As String

            If bArray Is Nothing Then Throw New System.ArgumentNullException(NameOf(bArray))

            ' Each byte becomes exactly two hex digits with no separator, so the length is twice
            ' the array's length. An empty array gives an empty string.
            Dim bBuffer As New StringBuilder(bArray.Length * 2)

            For i As Integer = 0 To bArray.Length - 1
                bBuffer.Append(bArray(i).ToHexString(2))
            Next

            Return bBuffer.ToString().ToUpperInvariant()

        End Function

        ' ToString(Co, Ch)

        <Extension()>
        Public Function ToNumberString(sNum As Int16) As String
            Return sNum.ToString("N0", CultureInfo.CurrentCulture)
        End Function
        <Extension()>
        Public Function ToNumberFixedString(sNum As Int16, nb As Integer) As String
            Dim format As String
            format = ToFormatInvariant("D{0}", nb)
            Return sNum.ToString(format, CultureInfo.CurrentCulture)
        End Function

        <Extension()>
        Public Function ToCustomString(sNum As Int16, format As String) As String
            Return sNum.ToString(format, CultureInfo.CurrentCulture)
        End Function

        ' Format chiffres romains

        <Extension()>
        Public Function ToChiffresRomains(sNum As Int16) As String
            Return ToChiffresRomains(CType(sNum, Integer))
        End Function

        ' ToString(Co, Ch)

        <Extension()>
        Public Function ToNumberString(iNum As Integer) As String
            Return iNum.ToString("N0", CultureInfo.CurrentCulture)
        End Function
        <Extension()>
        Public Function ToNumberInvariantString(iNum As Integer) As String
            Dim result As String
            result = iNum.ToString("N0", CultureInfo.InvariantCulture)
            ' Invariant "N0" groups with commas, which are removed: 1234567 gives "1234567".
            Return result.Replace(",", "")
        End Function
        <Extension()>
        Public Function ToNumberFixedString(iNum As Integer, nb As Integer) As String
            Dim format As String
            format = ToFormatInvariant("D{0}", nb)
            Return iNum.ToString(format, CultureInfo.CurrentCulture)
        End Function

        <Extension()>
        Public Function ToCustomString(iNum As Integer, format As String) As String
            Return iNum.ToString(format, CultureInfo.CurrentCulture)
        End Function

        ' Format chiffres romains

        <Extension()>
        Public Function ToChiffresRomains(iNum As Integer) As String

            ' Formatage des chiffres romains
            Dim chiffres As New StringBuilder
            Dim solde As Integer
            solde = iNum

            Dim quotient As Integer
            Dim modulo As Integer
            Dim cRomains() As String
            cRomains = New String() {"M", "D", "C", "L", "X", "V", "I"}
            Dim cDecimaux() As Integer
            cDecimaux = New Integer() {1000, 500, 100, 50, 10, 5, 1}

            ' Seul les petits chiffres sont pris en charge.
            If iNum > 3999 Then
                Throw New OverflowException(ToFormatInvariant(My.Resources.GallaTor_Common.ToChiffresRomains_OverflowException, iNum))
            End If

            Dim i As Integer = 0
            Do

                ' Calcul des nombres
                Do While solde >= cDecimaux(i)

                    ' Extraction du multiple du chiffre décimal : calcul du modulo
                    modulo = solde Mod cDecimaux(i)
                    ' calcul du nombre d'occurence du chiffre décimal
                    quotient = CInt(((solde - modulo) / cDecimaux(i)))

                    ' up date solde
                    solde = modulo

                    ' The quotient is one decimal digit of the value. For M it is at most 3,
                    ' because of the 3999 limit, so i - 1 and i - 2 are only reached from C
                    ' onward. Worked example: 1994 gives M, CM, XC, IV, that is MCMXCIV.
                    If quotient < 4 Then
                        For j As Integer = 1 To quotient
                            chiffres.Append(cRomains(i))
                        Next
                    ElseIf quotient = 4 Then
                        ' Ex x4 = XL
                        chiffres.Append(cRomains(i))
                        ' forcément le cran supérieur
                        chiffres.Append(cRomains(i - 1))
                    ElseIf quotient = 5 Then
                        ' A digit of 5 is the five symbol alone, such as D for 500.
                        chiffres.Append(cRomains(i - 1))
                    ElseIf quotient > 5 And quotient < 9 Then
                        ' Ex x7 = LXX
                        chiffres.Append(cRomains(i - 1))
                        ' Digits 6 to 8 are the five symbol followed by quotient - 5 copies of the
                        ' unit: 7 gives LXX at the tens.
                        For j As Integer = 6 To quotient
                            chiffres.Append(cRomains(i))
                        Next
                    ElseIf quotient = 9 Then
                        ' Ex x9 = XC
                        chiffres.Append(cRomains(i))
                        ' forcément le cran supérieur
                        chiffres.Append(cRomains(i - 2))
                    End If

                Loop

                ' Incrémentation du compteur
                i += 2

            Loop While i <= 6

            Return chiffres.ToString()

        End Function

        ' ToOracleDate

        <Extension()>
        Public Function ToOracleDate(iNum As Integer, returnNullIfZero As Boolean) As DateTime
            ' Nothing for a DateTime is DateTime.MinValue, which is the same value that day 1
            ' returns.
            If iNum = 0 And returnNullIfZero Then Return Nothing
            Dim result = New Date(1, 1, 1)
            Return result.AddDays(iNum).AddDays(-1)
        End Function

        ' ToString(Co, Ch)

        <Extension()>
        Public Function ToNumberString(lNum As Long) As String
            Return lNum.ToString("N0", CultureInfo.CurrentCulture)
        End Function
        <Extension()>
        Public Function ToNumberFixedString(lNum As Long, nb As Integer) As String
            Dim format As String
            format = ToFormatInvariant("D{0}", nb)
            Return lNum.ToString(format, CultureInfo.CurrentCulture)
        End Function
        <Extension()>
        Public Function ToCustomString(lNum As Long, format As String) As String
            Return lNum.ToString(format, CultureInfo.CurrentCulture)
        End Function

        ' ToOracleDate

        <Extension()>
        Public Function ToOracleDate(lNum As Long, returnNullIfZero As Boolean) As DateTime
            If lNum = 0 And returnNullIfZero Then Return Nothing
            Dim result = New Date(1, 1, 1)
            Return result.AddDays(lNum).AddDays(-1)
        End Function

#End Region

#Region "Format Dates & times"

        <Extension()>
        Public Function ToCustomString(dDate As DateTime, format As String) As String
            Return dDate.ToString(format, CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' Ticks below one millisecond are not checked.
        ''' </summary>
        <Extension()>
        Public Function HasTime(dDate As DateTime) As Boolean

            ' Extraction partie heure
            If dDate.Hour <> 0 Then Return True

            ' Extraction partie minutes
            If dDate.Minute <> 0 Then Return True

            ' Extraction partie secondes
            If dDate.Second <> 0 Then Return True

            ' Extraction partie milli-secondes
            If dDate.Millisecond <> 0 Then Return True

            Return False

        End Function

#End Region

#Region "ToString Substitution"
        ''' <summary>
        ''' Affichage de la durée d'un objet timespan
        ''' </summary>
        ''' <param name="tSpan"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Public Function ToDurationString(tSpan As TimeSpan) As String

            Dim schemaWithDays As String
            schemaWithDays = My.Resources.GallaTor_Common.ToDurationString_DaysSchema

            Dim schema2 As String
            schema2 = My.Resources.GallaTor_Common.ToDurationString_HoursSchema

            ' Days are shown only when at least one whole day exists. The days resource receives
            ' days, hours, minutes and seconds as {0} to {3}; the hours resource receives hours,
            ' minutes and seconds as {0} to {2}.
            If tSpan.Days > 0 Then

                Return String.Format(CultureInfo.InvariantCulture, schemaWithDays, tSpan.Days, tSpan.Hours, tSpan.Minutes, tSpan.Seconds)

            Else

                Return String.Format(CultureInfo.InvariantCulture, schema2, tSpan.Hours, tSpan.Minutes, tSpan.Seconds)

            End If

        End Function

#End Region

#Region "Reflexion"


        ''' <summary>
        ''' Create an instance of an object corresponding to the given type.
        ''' This method try to manage the case of COM class/library who may throw a NotSupportedException 
        '''   or a NotImplementedException. It will try to use the NewInstance static method of class or
        '''   a parameterless constructor. This method cannot manage InvalidComObjectException caused by
        '''   the fact that the ClassInterfaceAttribute is set on "None" nor pass parameters to constructor.
        ''' </summary>
        ''' <param name="ty">Type to instantiate.</param>
        ''' <returns>The instanciated object.</returns>
        ''' <exception cref="System.ArgumentNullException">The given type is null.</exception>
        ''' <exception cref="System.TypeLoadException">The object cannot be instantiate.</exception>
        ''' <remarks>
        ''' Does not use the Activator.CreateInstance to check only once for NewInstance method.
        ''' </remarks>
        <Extension()>
        Public Function CreateInstance(ty As Type) As [Object]

            If ty Is Nothing Then Throw New System.ArgumentNullException(NameOf(ty))

            Return CreateInstance(ty, BindingFlags.[Default])

        End Function

        ''' <summary>
        ''' Create an instance of an object corresponding to the given type.
        ''' This method try to manage the case of COM class/library who may throw a NotSupportedException 
        '''   or a NotImplementedException. It will try to use the NewInstance static method of class or
        '''   a parameterless constructor. This method cannot manage InvalidComObjectException caused by
        '''   the fact that the ClassInterfaceAttribute is set on "None" nor pass parameters to constructor.
        ''' </summary>
        ''' <param name="ty">Type to instantiate.</param>
        ''' <param name="bindingAttr">Custom binding constraints.</param>
        ''' <returns>The instanciated object.</returns>
        ''' <exception cref="System.ArgumentNullException">The given type is null.</exception>
        ''' <exception cref="System.TypeLoadException">The object cannot be instantiate.</exception>
        ''' <remarks>
        ''' Does not use the Activator.CreateInstance to check only once for NewInstance method.
        ''' </remarks>
        <Extension()>
        Public Function CreateInstance(ty As Type, bindingAttr As BindingFlags) As [Object]

            If ty Is Nothing Then Throw New System.ArgumentNullException(NameOf(ty))

            ' A public method named NewInstance, if found, takes precedence over constructors and
            ' is called with no arguments. bindingAttr applies only to the Activator path.
            Try

                ' If NewInstance exists, try to use it
                Dim newInstance = ty.[GetMethod]("NewInstance")

                If Not newInstance Is Nothing Then

                    Return newInstance.Invoke(ty, CType(Nothing, [Object]()))

                Else

                    ' Use the Activator
                    Return Activator.CreateInstance(ty, bindingAttr, CType(Nothing, Binder), CType(Nothing, [Object]()), CType(Nothing, CultureInfo))

                End If

            Catch comex As InvalidComObjectException

                ' Every failure listed here is rewrapped as TypeLoadException with the original as
                ' inner exception, so callers handle one exception type. An exception thrown
                ' inside NewInstance or a constructor arrives as TargetInvocationException.
                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), comex)

            Catch comex As COMException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), comex)

            Catch [me] As MissingMethodException

                ' MissingMethodException derives from MemberAccessException, and
                ' ArgumentNullException from ArgumentException. The specific catches must stay
                ' above the general ones, or the compiler rejects them as unreachable.
                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), [me])

            Catch nse As NotSupportedException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), nse)

            Catch tle As TypeLoadException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), tle)

            Catch tie As TargetInvocationException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), tie)

            Catch exNull As ArgumentNullException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), exNull)

            Catch mae As MemberAccessException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), mae)

            Catch ae As ArgumentException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), ae)

            End Try

        End Function

        ''' <summary>
        ''' Create an instance of an object corresponding to the given type.
        ''' This method try to manage the case of COM class/library who may throw a NotSupportedException 
        '''   or a NotImplementedException. It will try to use the NewInstance static method of class or
        '''   a parameterless constructor. This method cannot manage InvalidComObjectException caused by
        '''   the fact that the ClassInterfaceAttribute is set on "None" nor pass parameters to constructor.
        ''' </summary>
        ''' <param name="ty">Type to instantiate.</param>
        ''' <param name="args">The parameters to pass to the constructor</param>
        ''' <returns>The instanciated object.</returns>
        ''' <exception cref="System.ArgumentNullException">The given type is null.</exception>
        ''' <exception cref="System.TypeLoadException">The object cannot be instantiate.</exception>
        ''' <remarks>
        ''' Does not use the Activator.CreateInstance to check only once for NewInstance method.
        ''' </remarks>
        <Extension()>
        Public Function CreateInstance(ty As Type, ParamArray args As [Object]()) As [Object]

            If ty Is Nothing Then Throw New System.ArgumentNullException(NameOf(ty))

            Return CreateInstance(ty, BindingFlags.[Default], args)

        End Function

        ''' <summary>
        ''' Create an instance of an object corresponding to the given type.
        ''' This method try to manage the case of COM class/library who may throw a NotSupportedException 
        '''   or a NotImplementedException. It will try to use the NewInstance static method of class or
        '''   a parameterless constructor. This method cannot manage InvalidComObjectException caused by
        '''   the fact that the ClassInterfaceAttribute is set on "None" nor pass parameters to constructor.
        ''' </summary>
        ''' <param name="ty">Type to instantiate.</param>
        ''' <param name="bindingAttr">Custom binding constraints.</param>
        ''' <param name="args">The parameters to pass to the constructor</param>
        ''' <returns>The instanciated object.</returns>
        ''' <exception cref="System.ArgumentNullException">The given type is null.</exception>
        ''' <exception cref="System.TypeLoadException">The object cannot be instantiate.</exception>
        ''' <remarks>
        ''' Does not use the Activator.CreateInstance to check only once for NewInstance method.
        ''' </remarks>
        <Extension()>
        Public Function CreateInstance(ty As Type, bindingAttr As BindingFlags, ParamArray args As [Object]()) As [Object]

            If ty Is Nothing Then Throw New System.ArgumentNullException(NameOf(ty))

            Try

                ' If NewInstance exists, try to use it
                Dim newInstance = ty.[GetMethod]("NewInstance")

                If Not newInstance Is Nothing Then

                    ' The same args array goes to NewInstance or to the constructor, so both must
                    ' accept the same parameter list.
                    Return newInstance.Invoke(ty, args)

                Else

                    ' Use the Activator
                    Return Activator.CreateInstance(ty, bindingAttr, CType(Nothing, Binder), args, CType(Nothing, CultureInfo))

                End If

            Catch comex As InvalidComObjectException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), comex)

            Catch comex As COMException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), comex)

            Catch [me] As MissingMethodException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), [me])

            Catch nse As NotSupportedException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), nse)

            Catch tle As TypeLoadException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), tle)

            Catch tie As TargetInvocationException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), tie)

            Catch exNull As ArgumentNullException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), exNull)

            Catch mae As MemberAccessException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), mae)

            Catch ae As ArgumentException

                Throw New TypeLoadException(ToFormatInvariant(My.Resources.GallaTor_Common.CreateInstance_TypeLoadException, ty.FullName), ae)

            End Try

        End Function

        ''' <summary>
        ''' Return a boolean value indicating if the type inherit from the specified base type even with
        '''   a generic base type.
        ''' </summary>
        ''' <param name="typeToTest">Type to test.</param>
        ''' <param name="baseToCompare">Base type to compare with.</param>
        ''' <returns>True if typeToTest inherit from baseToCompare, else false.</returns>
        <Extension()>
        Public Function IsSubClassOfType(typeToTest As Type, baseToCompare As Type) As Boolean

            If typeToTest Is Nothing Then Throw New System.ArgumentNullException(NameOf(typeToTest))
            If baseToCompare Is Nothing Then Throw New System.ArgumentNullException(NameOf(baseToCompare))

            ' For a non-generic base this is IsSubclassOf, which returns False when both types are
            ' the same.
            If baseToCompare.IsGenericType = False Then Return typeToTest.IsSubclassOf(baseToCompare)

            Dim isEqual As Boolean
            isEqual = False

            ' For a generic base, open generic definitions are compared along the BaseType chain,
            ' starting with typeToTest itself. Type arguments are ignored, so List(Of Integer)
            ' against List(Of String) returns True. Interfaces are never examined.
            Do Until isEqual = True

                Dim realTypeToTest As Type
                realTypeToTest = If(typeToTest.IsGenericType, typeToTest.GetGenericTypeDefinition(), typeToTest)

                If realTypeToTest Is baseToCompare.GetGenericTypeDefinition() Then
                    Return True
                End If

                ' Object has no BaseType, so the walk always ends after the root of the chain.
                If typeToTest.BaseType Is Nothing Then

                    isEqual = True

                Else

                    typeToTest = typeToTest.BaseType

                End If

            Loop

            Return False

        End Function

        ''' <summary>
        ''' Extension permettant de recupérer la version d'une assembly
        ''' </summary>
        ''' <param name="ass"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Public Function ToVersion(ass As Assembly) As Version

            ' A Nothing assembly gives Nothing rather than an exception.
            If ass Is Nothing Then Return Nothing

            Dim start As Integer
            ' The version is read from the text of the assembly full name, between "Version=" and
            ' the next comma.
            start = ass.FullName.IndexOf("Version=", StringComparison.Ordinal) + 8

            Dim bufferString As String
            bufferString = ass.FullName.Substring(start)

            Dim [end] As Integer
            [end] = bufferString.IndexOf(",", StringComparison.Ordinal)
            bufferString = bufferString.Substring(0, [end])

            Return New Version(bufferString)

        End Function

        ''' <summary>
        ''' Extension permettant de retourner le flux de sortie d'un fichier ressource situé dans une assembly.
        ''' </summary>
        ''' <param name="ass"></param>
        ''' <param name="ressourceName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()>
        Public Function GiveRessourceFile(ass As Assembly, ressourceName As String) As Stream

            ' A Nothing assembly returns Nothing, while a Nothing name raises
            ' ArgumentNullException.
            If ass Is Nothing Then Return Nothing
            If ressourceName Is Nothing Then Throw New System.ArgumentNullException(NameOf(ressourceName))

            Dim stream As Stream
            ' The name must be the full manifest resource name, and the lookup is case-sensitive.
            ' The caller owns and must dispose the returned stream.
            stream = ass.[GetManifestResourceStream](ressourceName)

            If stream Is Nothing Then

                Throw New System.IO.FileNotFoundException(ToFormatInvariant(My.Resources.GallaTor_Common.GiveRessourceFile_FileNotFoundException, ressourceName, ass.FullName), ressourceName)

            End If

            Return stream

        End Function
#End Region

#Region "Enumérations"

        <SuppressMessage("Microsoft.Maintainability", "CA1505:AvoidUnmaintainableCode")>
        <SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")>
        <Extension()>
        Public Function ToDepartementString(dept As Objets.References.Departement) As String

            ' Maps each value to its French display name. A value not listed here raises
            ' InvalidOperationException.
            Select Case dept
                Case Objets.References.Departement.NonDefini
                    Return "[Non défini]"
                Case Objets.References.Departement.Ain
                    Return "Ain"
                Case Objets.References.Departement.Aisne
                    Return "Aisne"
                Case Objets.References.Departement.Allier
                    Return "Allier"
                Case Objets.References.Departement.AlpesHautesProvence
                    Return "Alpes de Hautes-Provence"
                Case Objets.References.Departement.HautesAlpes
                    Return "Hautes-Alpes"
                Case Objets.References.Departement.AlpesMaritimes
                    Return "Alpes-Maritimes"
                Case Objets.References.Departement.Ardeche
                    Return "Ardèche"
                Case Objets.References.Departement.Ardennes
                    Return "Ardennes"
                Case Objets.References.Departement.Ariege
                    Return "Ariège"
                Case Objets.References.Departement.Aube
                    Return "Aube"
                Case Objets.References.Departement.Aude
                    Return "Aude"
                Case Objets.References.Departement.Aveyron
                    Return "Aveyron"
                Case Objets.References.Departement.BouchesDuRhone
                    Return "Bouches-du-Rhone"
                Case Objets.References.Departement.Calvados
                    Return "Calvados"
                Case Objets.References.Departement.Cantal
                    Return "Cantal"
                Case Objets.References.Departement.Charente
                    Return "Charente"
                Case Objets.References.Departement.CharenteMaritime
                    Return "Charente-Maritime"
                Case Objets.References.Departement.Cher
                    Return "Cher"
                Case Objets.References.Departement.Correze
                    Return "Corrèze"
                Case Objets.References.Departement.CorseDuSud
                    Return "Corse-du-Sud"
                Case Objets.References.Departement.HauteCorse
                    Return "Haute-Corse"
                Case Objets.References.Departement.CoteDor
                    Return "Côte d'Or"
                Case Objets.References.Departement.CotesDarmor
                    Return "Côtes d'Armor"
                Case Objets.References.Departement.Creuse
                    Return "Creuse"
                Case Objets.References.Departement.Dordogne
                    Return "Dordogne"
                Case Objets.References.Departement.Doubs
                    Return "Doubs"
                Case Objets.References.Departement.Drome
                    Return "Drôme"
                Case Objets.References.Departement.Eure
                    Return "Eure"
                Case Objets.References.Departement.EureEtLoir
                    Return "Eure-et-Loir"
                Case Objets.References.Departement.Finistere
                    Return "Finistère"
                Case Objets.References.Departement.Gard
                    Return "Gard"
                Case Objets.References.Departement.HauteGaronne
                    Return "Haute-Garonne"
                Case Objets.References.Departement.Gers
                    Return "Gers"
                Case Objets.References.Departement.Gironde
                    Return "Gironde"
                Case Objets.References.Departement.Herault
                    Return "Hérault"
                Case Objets.References.Departement.IlleEtVilaine
                    Return "Ille-et-Vilaine"
                Case Objets.References.Departement.Indre
                    Return "Indre"
                Case Objets.References.Departement.IndreEtLoire
                    Return "Indre-et-Loire"
                Case Objets.References.Departement.Isere
                    Return "Isère"
                Case Objets.References.Departement.Jura
                    Return "Jura"
                Case Objets.References.Departement.Landes
                    Return "Landes"
                Case Objets.References.Departement.LoirEtCher
                    Return "Loir-et-Cher"
                Case Objets.References.Departement.Loire
                    Return "Loire"
                Case Objets.References.Departement.HauteLoire
                    Return "Haute-Loire"
                Case Objets.References.Departement.LoireAtlantique
                    Return "Loire-Atlantique"
                Case Objets.References.Departement.Loiret
                    Return "Loiret"
                Case Objets.References.Departement.Lot
                    Return "Lot"
                Case Objets.References.Departement.LotEtGaronne
                    Return "Lot-et-Garonne"
                Case Objets.References.Departement.Lozere
                    Return "Lozère"
                Case Objets.References.Departement.MaineEtLoire
                    Return "Maine-et-Loire"
                Case Objets.References.Departement.Manche
                    Return "Manche"
                Case Objets.References.Departement.Marne
                    Return "Marne"
                Case Objets.References.Departement.HauteMarne
                    Return "Haute-Marne"
                Case Objets.References.Departement.Mayenne
                    Return "Mayenne"
                Case Objets.References.Departement.MeurtheEtMoselle
                    Return "Meurthe-et-Moselle"
                Case Objets.References.Departement.Meuse
                    Return "Meuse"
                Case Objets.References.Departement.Morbihan
                    Return "Morbihan"
                Case Objets.References.Departement.Moselle
                    Return "Moselle"
                Case Objets.References.Departement.Nievre
                    Return "Nièvre"
                Case Objets.References.Departement.Nord
                    Return "Nord"
                Case Objets.References.Departement.Oise
                    Return "Oise"
                Case Objets.References.Departement.Orne
                    Return "Orne"
                Case Objets.References.Departement.PasDeCalais
                    Return "Pas de Calais"
                Case Objets.References.Departement.PuyDeDome
                    Return "Puy de Dôme"
                Case Objets.References.Departement.PyreneesAtlantiques
                    Return "Pyrénées-Atlantiques"
                Case Objets.References.Departement.HautesPyrenees
                    Return "Hautes-Pyrénées"
                Case Objets.References.Departement.PyreneesOrientales
                    Return "Pyrénées-Orientales"
                Case Objets.References.Departement.BasRhin
                    Return "Bas-Rhin"
                Case Objets.References.Departement.HautRhin
                    Return "Haut-Rhin"
                Case Objets.References.Departement.Rhone
                    Return "Rhône"
                Case Objets.References.Departement.HauteSaone
                    Return "Haute-Saône"
                Case Objets.References.Departement.SaoneEtLoire
                    Return "Saône-et-Loire"
                Case Objets.References.Departement.Sarthe
                    Return "Sarthe"
                Case Objets.References.Departement.Savoie
                    Return "Savoie"
                Case Objets.References.Departement.HauteSavoie
                    Return "Haute-Savoie"
                Case Objets.References.Departement.Paris
                    Return "Paris"
                Case Objets.References.Departement.SeineMaritime
                    Return "Seine-Maritime"
                Case Objets.References.Departement.SeineEtMarne
                    Return "Seine-et-Marne"
                Case Objets.References.Departement.Yvelines
                    Return "Yvelines"
                Case Objets.References.Departement.DeuxSevres
                    Return "Deux-Sèvres"
                Case Objets.References.Departement.Somme
                    Return "Somme"
                Case Objets.References.Departement.Tarn
                    Return "Tarn"
                Case Objets.References.Departement.TarnEtGaronne
                    Return "Tarn-et-Garonne"
                Case Objets.References.Departement.Var
                    Return "Var"
                Case Objets.References.Departement.Vaucluse
                    Return "Vaucluse"
                Case Objets.References.Departement.Vendee
                    Return "Vendée"
                Case Objets.References.Departement.Vienne
                    Return "Vienne"
                Case Objets.References.Departement.HauteVienne
                    Return "Haute-Vienne"
                Case Objets.References.Departement.Vosges
                    Return "Vosges"
                Case Objets.References.Departement.Yonne
                    Return "Yonne"
                Case Objets.References.Departement.TerritoireDeBelfort
                    Return "Territoire de Belfort"
                Case Objets.References.Departement.Essonne
                    Return "Essonne"
                Case Objets.References.Departement.HautsDeSeine
                    Return "Hauts de Seine"
                Case Objets.References.Departement.SeineSaintDenis
                    Return "Seine-Saint-Denis"
                Case Objets.References.Departement.ValDeMarne
                    Return "Val de Marne"
                Case Objets.References.Departement.ValDoise
                    Return "Val d'Oise"
                Case Objets.References.Departement.Guadeloupe
                    Return "Guadeloupe"
                Case Objets.References.Departement.Martinique
                    Return "Martinique"
                Case Objets.References.Departement.Reunion
                    Return "Réunion"
                Case Objets.References.Departement.Mayotte
                    Return "Mayotte"
                Case Objets.References.Departement.ToutDepartement
                    Return "Tous départements"
                Case Objets.References.Departement.RegionAlsace
                    Return "Région Alsace"
                Case Objets.References.Departement.RegionAquitaine
                    Return "Région Aquitaine"
                Case Objets.References.Departement.RegionAuvergne
                    Return "Région Auvergne"
                Case Objets.References.Departement.RegionBasseNormandie
                    Return "Région Basse-Normandie"
                Case Objets.References.Departement.RegionBourgogne
                    Return "Région Bourgogne"
                Case Objets.References.Departement.RegionBretagne
                    Return "Région Bretagne"
                Case Objets.References.Departement.RegionCentre
                    Return "Région Centre"
                Case Objets.References.Departement.RegionChampagneArdennes
                    Return "Région Champagne-Ardennes"
                Case Objets.References.Departement.RegionCorse
                    Return "Région Corse"
                Case Objets.References.Departement.RegionFrancheComte
                    Return "Région Franche-Comté"
                Case Objets.References.Departement.RegionGuadeloupe
                    Return "Région Guadeloupe"
                Case Objets.References.Departement.RegionGuyane
                    Return "Région Guyane"
                Case Objets.References.Departement.RegionHauteNormandie
                    Return "Région Haute-Normandie"
                Case Objets.References.Departement.RegionIleDeFrance
                    Return "Région Ile de France"
                Case Objets.References.Departement.RegionReunion
                    Return "Région Réunion"
                Case Objets.References.Departement.RegionLanguedocRoussillon
                    Return "Région Languedoc-Roussillon"
                Case Objets.References.Departement.RegionLimousin
                    Return "Région Limousin"
                Case Objets.References.Departement.RegionLorraine
                    Return "Région Lorraine"
                Case Objets.References.Departement.RegionMartinique
                    Return "Région Martinique"
                Case Objets.References.Departement.RegionMayotte
                    Return "Région Mayotte"
                Case Objets.References.Departement.RegionMidiPyrenees
                    Return "Région Midi-Pyrénées"
                Case Objets.References.Departement.RegionNordPasDeCalais
                    Return "Région Nord-Pas de Calais"
                Case Objets.References.Departement.RegionPaysLoire
                    Return "Région Pays de Loire"
                Case Objets.References.Departement.RegionPicardie
                    Return "Région Picardie"
                Case Objets.References.Departement.RegionPoitouCharentes
                    Return "Région Poitou-Charentes"
                Case Objets.References.Departement.RegionProvenceAlpesCoteAzur
                    Return "Région PACA"
                Case Objets.References.Departement.RegionRhoneAlpes
                    Return "Région Rhône-Alpes"
                Case Objets.References.Departement.TouteRegion
                    Return "Toutes régions"
                Case Else
                    Throw New InvalidOperationException(ToFormatInvariant(My.Resources.GallaTor_Common.ToDepartementString_InvalidOperationException, dept))
            End Select

        End Function

#End Region

#Region "Files"

#If CODE_ANALYSIS Then
        <SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")>
#End If
        <Extension()>
        Public Function ToMD5Hash([file] As FileInfo) As String

            If [file] Is Nothing Then Throw New System.ArgumentNullException(NameOf([file]))

            ' This FileStream constructor shares the file for reading only, so a file held open
            ' for writing raises IOException.
            Using fs As New FileStream([file].FullName, FileMode.Open, FileAccess.Read)

                Using md5 As New MD5CryptoServiceProvider

                    Dim md5Buffer() As Byte
                    md5Buffer = md5.ComputeHash(fs)

                    ' The MD5 digest is always 16 bytes, which gives 32 uppercase hex characters.
                    Return md5Buffer.ToHexString()

                End Using

            End Using

        End Function

#If CODE_ANALYSIS Then
        <SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")>
#End If
        <Extension()>
        Public Sub CopyToRecursively(source As DirectoryInfo, dest As DirectoryInfo)

            If source Is Nothing Then Throw New System.ArgumentNullException(NameOf(source))
            If dest Is Nothing Then Throw New System.ArgumentNullException(NameOf(dest))

            ' Création des nouveaux répertoires
            Dim diBuffer As DirectoryInfo
            Dim pileDir As New Stack(Of DirectoryInfo)

            ' Stacks dest and every ancestor, so they are created from the root down, parents
            ' before children.
            diBuffer = dest

            While diBuffer IsNot Nothing
                pileDir.Push(diBuffer)
                diBuffer = diBuffer.Parent
            End While

            Do While pileDir.Count > 0
                diBuffer = pileDir.Pop()
                ' DirectoryInfo.Exists is cached, so it is refreshed before being trusted.
                diBuffer.Refresh()
                If diBuffer.Exists = False Then
                    diBuffer.Create()
                End If
            Loop

            ' Directories are recreated before any file is copied. Each file then has its target
            ' folder, and empty source folders are reproduced too.
            For Each dir In Directory.GetDirectories(source.FullName, "*", SearchOption.AllDirectories)
                ' A path is mapped by replacing the source full path with the dest full path:
                ' source\sub\a.txt becomes dest\sub\a.txt.
                Directory.CreateDirectory(dir.Replace(source.FullName, dest.FullName))
            Next

            ' Copie des fichiers
            For Each filePath As String In Directory.GetFiles(source.FullName, "*.*", SearchOption.AllDirectories)
                ' Existing target files are overwritten.
                File.Copy(filePath, filePath.Replace(source.FullName, dest.FullName), True)
            Next

        End Sub

        <Extension()>
        Public Sub RemoveEmptyDirectories(dir As DirectoryInfo)

            If dir Is Nothing Then Throw New System.ArgumentNullException(NameOf(dir))

            TryRemoveEmptyDirectory(dir)

        End Sub

        Private Function TryRemoveEmptyDirectory(dir As DirectoryInfo) As Boolean

            ' A directory that is already gone counts as removed.
            If Directory.Exists(dir.FullName) = False Then Return True

            ' A directory with no subdirectories is deleted only when it also holds no files. This
            ' also applies to the directory passed to RemoveEmptyDirectories itself.
            If Directory.GetDirectories(dir.FullName).Length = 0 Then

                ' Only files directly in the directory
                If Directory.GetFiles(dir.FullName, "*.*", SearchOption.TopDirectoryOnly).Length = 0 Then

                    Directory.Delete(dir.FullName)
                    Return True

                Else

                    Return False

                End If

            Else

                ' Each time one subdirectory is removed, the listing is read again from disk,
                ' because the array already in hand still names the deleted folder.
                Do While True

                    ' Delete sub directories recursively
                    For Each s As String In Directory.GetDirectories(dir.FullName)

                        If TryRemoveEmptyDirectory(New DirectoryInfo(s)) = True Then

                            Continue Do

                        End If

                    Next

                    ' No subdirectory was removed in this pass. A directory that has none left goes
                    ' through the first branch again, which deletes it when it holds no files.
                    If Directory.GetDirectories(dir.FullName).Length = 0 Then Return TryRemoveEmptyDirectory(dir)

                    Return False

                Loop

            End If

        End Function

#End Region

#Region "Others"

        <Extension()>
        Public Function ReplaceObjectId(entity As BaseEntity, value As Guid) As BaseEntity
            ' Returns the same instance, so calls can be chained.
            If entity Is Nothing Then Return Nothing
            entity.ReplaceObjectId(value)
            Return entity
        End Function

        <Extension()>
        Public Function ToStream(img As Image) As Stream
            If img Is Nothing Then Return Nothing
            Dim nStream As New MemoryStream()
            ' Saves in the image's own format, then rewinds so the caller reads from the start.
            ' An image made in memory has no encoder for its raw format, so it is saved as PNG.
            ' The caller owns the stream.
            img.Save(nStream, If(img.RawFormat.Equals(Imaging.ImageFormat.MemoryBmp), Imaging.ImageFormat.Png, img.RawFormat))
            nStream.Position = 0
            Return nStream
        End Function

#End Region

    End Module

End Namespace
