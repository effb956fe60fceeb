Public Module modMath

    ''' <summary>
    ''' Goes through Decimal. For example, 3.14159 with 2 places gives 314.159, truncated toward zero to 314,
    ''' giving 3.14.
    ''' </summary>
    Function TruncateDecimal(Input As Decimal?, Places As Integer) As Decimal?

        If Input Is Nothing Then Return Nothing
        Dim InputDbl As Decimal? = Input
        Dim Factor As Decimal = CDec(10 ^ Places)
        InputDbl *= Factor
        Return Math.Truncate(InputDbl.Value) / Factor

    End Function


End Module
