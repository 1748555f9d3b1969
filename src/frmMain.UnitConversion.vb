Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents cboAppLanguageSelector As System.Windows.Forms.ComboBox

#Region "Functions"

    Private Function UnitConversion(ByRef Input_Val As Double, ByRef Units As Integer) As String
        '------------------------------------------------------------
        '  CONVERSION FROM 'mm' TO
        '  0 = meter
        '  1 = feet (English)
        '  2 = feet (US)
        '  3 = feet and inches
        ' <returns>The desired distance reported in a specific units</returns>
        '--------------------------------------------------------------

        Dim strDist As String
        Dim dblDist As Double
        '-------------------------------------------
        'INPUT VALUE IS IN METERS
        If Units = 0 Then

            dblDist = Input_Val / 1000
            If strDataloaderLanguage = "Japanese" Then
                ' Index 1 gives four decimals and any other index gives three.
                If cboRounding.SelectedIndex = 1 Then
                    dblDist = Math.Round(dblDist, 4)
                    strDist = Format(dblDist, "###0.0000")
                Else
                    dblDist = Math.Round(dblDist, 3)
                    strDist = Format(dblDist, "###0.000")
                End If
            Else
                dblDist = Math.Round(dblDist, 6)
                strDist = Format(dblDist, "###0.000000")
            End If


            '-------------------------------------------
            'INPUT VALUE IS IN FEET (English)
        ElseIf Units = 1 Then

            dblDist = (Input_Val / 1000) * METER_TO_INT_FEET 'meters per mm / difference

            dblDist = Math.Round(dblDist, 3)
            strDist = CStr(dblDist)
            '-------------------------------------------
            'INPUT VALUE IS IN FEET (US)
        ElseIf Units = 2 Then

            dblDist = (Input_Val / 1000) * METER_TO_US_FEET 'meters per mm / difference

            dblDist = Math.Round(dblDist, 3)
            strDist = CStr(dblDist)
            '-------------------------------------------
            'INPUT VALUE IS IN FEET AND INCHES
        ElseIf Units = 3 Then

            Dim feet As Integer
            Dim inches As Integer
            Dim lastEighth As Short

            dblDist = (Input_Val / 1000) * METER_TO_US_FEET 'meters per mm / difference

            ' Fix truncates toward zero, so a negative distance keeps its sign only in feet, and
            ' Abs keeps the inch and sixteenth parts positive. Under one foot the sign is put in
            ' front of the 0 feet below.
            feet = Fix(dblDist) 'integer
            dblDist = Math.Abs(dblDist - feet) * 12
            inches = Fix(dblDist)
            dblDist = Math.Abs(dblDist - inches) * 16
            ' Truncating to two decimals before rounding keeps tiny float excess from pushing a
            ' value over a half. For example, 1000 mm gives 3.28083 ft, so 3 feet, 3.37 inches,
            ' 5.92 sixteenths rounded to 6, giving "3*03*06".
            dblDist = Fix(dblDist * 100)
            dblDist = dblDist / 100

            ' Math.Round uses banker's rounding here, so a value of exactly 2.5 sixteenths becomes
            ' 2 and 3.5 becomes 4.
            lastEighth = CShort(Math.Round(dblDist))
            ' A value that rounds up to 16 sixteenths carries one inch.
            If lastEighth >= 16.0 Then
                lastEighth = lastEighth - 16
                inches = inches + 1
                If inches >= 12 Then
                    inches = inches - 12
                    If Input_Val >= 0 Then
                        feet = feet + 1
                    Else
                        feet = feet - 1
                    End If
                End If
            End If

            ' Fields are separated by "*", and the inch and sixteenth fields are zero-padded to
            ' two digits.
            strDist = CStr(feet) & "*"
            If feet = 0 And Input_Val < 0 Then strDist = "-" & strDist

            If inches < 10 Then
                strDist = strDist & "0" & CStr(inches) & "*"
            Else
                strDist = strDist & CStr(inches) & "*"
            End If

            If lastEighth < 10 Then
                strDist = strDist & "0" & CStr(lastEighth)
            Else
                strDist = strDist & CStr(lastEighth)
            End If

        Else
            dblDist = Input_Val / 1000

            dblDist = Math.Round(dblDist, 6)
            strDist = CStr(dblDist)

        End If


        'INPUT GOES OUT IN METERS', FEET (English) OR FEET (US), AND AS FEET AND INCHES
        UnitConversion = strDist

    End Function

#End Region
End Class
