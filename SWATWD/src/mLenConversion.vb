''' <summary>
''' Converts length text such as "60 mi" or "3/4 in" into another length unit, and extracts the
''' numeric part, the label part, or the value written just before a label from free text.
''' Num_Part_Of and Lab_Part_Of split an input at the first character that cannot belong to a
''' number. lengthConversion calls both, turns the value into meters through one Select Case, then
''' into the target unit through a second one with the inverse factors. The string constants supply
''' those factors and are converted to numbers where they are used.
''' </summary>
Module mLenConversion
    ''' <summary>
    ''' The constants are strings, so each must stay readable as a number wherever arithmetic
    ''' converts it implicitly.
    ''' </summary>
    Public Const s_1m As String = "60"
    Public Const s_1h As String = "3600"
    Public Const s_1d As String = "86400"
    Public Const s_1Wk As String = "604800"
    Public Const s_1JYr As String = "31557600"
    Public Const s_1GYr As String = "31556952"
    Public Const LightSpeed As String = "299792458"
    Public Const m_1In As String = "0.0254"
    Public Const m_1Ft As String = "0.3048"
    Public Const m_1Yd As String = "0.9144"
    Public Const m_1Mi As String = "1609.344"
    Public Const m_1NMi As String = "1852"
    Public Const m_1LS As String = "299792458#"
    Public Const m_1AU As String = "149597870000#"
    Public Const m_1LY As String = "9.4607304725808E+15"
    Public Const m_1Psc As String = "3.0856775814913673E+16"
    Public Const Kg_1Lb As String = "0.45359237"
    Public Const Kg_1Oz As String = "0.028349523125"
    Public Const Kg_1N As String = "9.80665"
    Public Const U_Grav As String = "6.67259E-11"
    Public Const E_Grav As String = "9.80665"
    Public Const Planck1 As String = "6.6260755E-34"
    Public Const Avogadro As String = "6.0221367E+23"
    Public Const L_1mol As String = "22.4141"
    Public Const StefBoltz As String = "0.0000000567051"

    Public Function Num_Part_Of(ByRef Argument) As Object
        '  modified to acomodate scientfic notation
        'get any leading "numeric" chars out of vector
        '(ignore leading spaces)

        Dim vector As String
        Dim char_ As String
        Dim i As Short
        Dim temp As String
        ' With binary text comparison, the language default, only a capital E is kept as an
        ' exponent marker: "1.5E3km" yields "1.5E3", but "1.5e3km" yields "1.5".
        Dim set_ As String = "-+.0123456789/E"

        vector = Trim(Argument)       'remove any leading spaces
        temp = ""
        For i = 1 To Len(vector)
            char_ = Mid(vector, i, 1)
            ' The scan stops at the first character outside the set, so "60 mi" gives "60" because
            ' the space ends it. Empty or all-space input returns "".
            If InStr(set_, char_) = 0 Then Exit For
            temp = temp & char_
        Next i

        Num_Part_Of = temp

    End Function
    Public Function Lab_Part_Of(ByRef Argument) As Object
        'get the chars that follow the leading "numeric" chars of vector
        '(ignore leading spaces)

        Dim vector As String
        Dim i As Short
        Dim set_ As String = "-+.0123456789/E"

        vector = Trim(Argument)
        For i = 1 To Len(vector)
            ' If every character is in the set, the loop leaves i at Len + 1 and Mid returns an
            ' empty label. Otherwise i marks where the label begins. For "60 mi", i stops at 3, so
            ' Mid gives " mi", which is trimmed to "mi".
            If InStr(set_, Mid(vector, i, 1)) = 0 Then Exit For
        Next i

        Lab_Part_Of = Trim(Mid(vector, i, Len(vector)))

    End Function
    Public Function Value_Of(ByRef Label, ByRef DataVector) As Object
        ' modified to accommodate scientific "notation"
        'get any leading value "near" the given label

        Dim char_ As String
        Dim vector As String
        Dim i As Short
        Dim trimmedLabel As String
        Dim temp As String
        Dim value_set As String = "+- 0.123456789/E"

        vector = Trim(DataVector)
        trimmedLabel = Trim(Label)
        Dim pos As Object
        ' Only the first occurrence of the label counts. If there is none, the result is an empty
        ' string.
        pos = InStr(vector, trimmedLabel)
        If pos = 0 Then
            Value_Of = ""
            Exit Function
        End If

        vector = Left(vector, pos - 1) 'look to left of label
        temp = ""
        ' One space between the value and its label is dropped so the backward scan starts on the
        ' value itself.
        If Right(vector, 1) = " " Then vector = Left(vector, Len(vector) - 1)
        ' The scan walks left until it meets a character outside the value set. For label "kg" in
        ' "mass 12.5 kg", it collects " 12.5", stops at "s", and trims the result to "12.5". Since
        ' spaces belong to the set, separate numbers before the label are gathered together: "3 4
        ' kg" gives "3 4".
        For i = Len(vector) To 1 Step -1
            char_ = Mid(vector, i, 1)
            If InStr(value_set, char_) = 0 Then
                Value_Of = Trim(temp)
                Exit Function
            End If
            temp = char_ & temp
        Next
        Value_Of = Trim(temp)

    End Function
    ''' <summary>
    ''' The result is either the converted number or one of the two error messages, so callers must
    ''' test it before treating it as a number.
    ''' </summary>
    Public Function lengthConversion(ByRef from_Units, ByRef To_Units) As Object
        ' function recognizes the full English spelling of Length units,
        ' the official metric symbols and names, or the almost universally
        ' used English, customary symbols.

        ' For example:   If Rochester_Dist = "60 mi" Then _
        '                         Rochester_Dist_In_KM = lengthConversion(Rochester_Dist, "km")

        Dim msgHead As String = "ERROR: Invalid length "
        Dim D_pos As Short
        Dim value_Part As String
        Dim from_Units_meter As String
        Dim errInput As String
        Dim errOutput As String
        errInput = msgHead & "input"
        errOutput = msgHead & "output units symbol"

        value_Part = Num_Part_Of(from_Units)

        '  strip off from_Units suffix
        Dim label_Part As String
        label_Part = UCase(Lab_Part_Of(from_Units))
        ' A bare number such as "60" has no unit and is rejected, as is a unit with no number.
        If label_Part = "" Or value_Part = "" Then   '  only picks up from_Units, if present
            lengthConversion = errInput
            GoTo L9999
        End If

        ' Val reads only up to the slash. For "3/4 in", Val("3/4") is 3 and Val("4") is 4, giving
        ' 0.75. The "IN" case then yields 0.75 * 0.0254 = 0.01905 m.
        D_pos = InStr(value_Part, "/")    ' see if it is X/Y
        If D_pos Then
            value_Part = Val(value_Part) / Val(Mid(value_Part, D_pos + 1, Len(value_Part)))
        End If

        '  get the length from_Units into the unit of METER
        Select Case label_Part
            Case "A"
                from_Units_meter = value_Part / 10000000000.0#
            Case "NM", "NANOMETER", "NANOMETERS"
                from_Units_meter = value_Part / 1000000000.0#
            Case "UM", "MICROMETER", "MICROMETERS", "MICRONS"
                from_Units_meter = value_Part / 1000000.0#
            Case "MM", "MILIMETER", "MILIMETERS", "MILLIMETER", "MILLIMETERS"
                from_Units_meter = value_Part / 1000.0#
            Case "CM", "CENTIMETER", "CENTIMETERS"
                from_Units_meter = value_Part / 100.0#
            Case "IN", "INCH", "INCHES"
                from_Units_meter = value_Part * m_1In
            Case "FT", "FEET"
                from_Units_meter = value_Part * m_1Ft
            Case "YD", "YARD", "YARDS"
                from_Units_meter = value_Part * m_1Yd
            Case "M", "METER", "METERS"
                from_Units_meter = value_Part
            Case "KM", "KILOMETER", "KILOMETERS"
                from_Units_meter = value_Part * 1000.0#
            Case "MI", "MILE", "MILES"
                from_Units_meter = value_Part * m_1Mi
            Case "NMI", "NAUTICAL MILE", "NAUTICAL MILES"
                from_Units_meter = value_Part * m_1NMi
            Case "AU"
                from_Units_meter = value_Part * Val(m_1AU)
            Case "LY"
                from_Units_meter = value_Part * m_1LY
            Case "PSC"
                from_Units_meter = value_Part * m_1Psc
            Case Else
                lengthConversion = errInput
                GoTo L9999
        End Select

        ' The target unit is the whole of To_Units, trimmed and uppercased, and applies the
        ' inverse of the source factor. For example, 0.01905 m to "cm" gives 1.905. An unknown
        ' target returns errOutput rather than errInput, so the caller can tell which side failed.
        label_Part = UCase(Trim(To_Units))
        Dim to_Unit_meter As String
        Select Case label_Part
            Case "A"
                to_Unit_meter = from_Units_meter * 10000000000.0#
            Case "NM", "NANOMETER", "NANOMETERS"
                to_Unit_meter = from_Units_meter * 1000000000.0#
            Case "UM", "MICROMETER", "MICROMETERS", "MICRONS"
                to_Unit_meter = from_Units_meter * 1000000.0#
            Case "MM", "MILIMETER", "MILIMETERS", "MILLIMETER", "MILLIMETERS"
                to_Unit_meter = from_Units_meter * 1000.0#
            Case "CM", "CENTIMETER", "CENTIMETERS"
                to_Unit_meter = from_Units_meter * 100.0#
            Case "IN", "INCH", "INCHES"
                to_Unit_meter = from_Units_meter / m_1In
            Case "FT", "FEET"
                to_Unit_meter = from_Units_meter / m_1Ft
            Case "YD", "YARD", "YARDS"
                to_Unit_meter = from_Units_meter / m_1Yd
            Case "M", "METER", "METERS"
                to_Unit_meter = from_Units_meter
            Case "KM", "KILOMETER", "KILOMETERS"
                to_Unit_meter = from_Units_meter / 1000.0#
            Case "MI", "MILE", "MILES"
                to_Unit_meter = from_Units_meter / m_1Mi
            Case "NMI", "NAUTICAL MILE", "NAUTICAL MILES"
                to_Unit_meter = from_Units_meter / m_1NMi
            Case "AU"
                to_Unit_meter = from_Units_meter / Val(m_1AU)
            Case "LY"
                to_Unit_meter = from_Units_meter / m_1LY
            Case "PSC"
                to_Unit_meter = from_Units_meter / m_1Psc
            Case Else
                lengthConversion = errOutput
                GoTo L9999
        End Select

        ' to_Unit_meter is a String, so the returned object holds the number as text.
        lengthConversion = to_Unit_meter

' Every error branch jumps here with the function value already set to its message.
L9999:

    End Function

End Module
