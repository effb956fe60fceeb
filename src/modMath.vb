Public Module modMath

    ''' <summary>
    ''' Goes through Double. For example, 3.14159 with 2 places gives 314.159, floored to 314,
    ''' giving 3.14.
    ''' </summary>
    Function TruncateDecimal(Input As Decimal?, Places As Integer) As Decimal?

        If Input Is Nothing Then Return Nothing
        Dim InputDbl As Double? = Input
        Dim Factor As Double = 10 ^ Places
        InputDbl *= Factor
        Return CDec(Math.Floor(CDec(InputDbl)) / (10 ^ Places))

    End Function


End Module
