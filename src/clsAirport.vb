''' <summary>
''' Plain data classes for runway records and runway ends, and two classes that each pair two
''' integer ids: an approach with a runway, and an airway with a segment. BitPlayer holds shared
''' bit-masking helpers that need no instance. The data classes have no logic, so any rules on their
''' values live in the code that fills them.
''' </summary>
Public Class BGLRunwayHeader

    Public Property ID As Short
    Public Property RecordSize As Integer
    Public Property SurfaceType As SurfaceType
    Public Property PrimaryRWNumber As Byte
    Public Property PrimaryRWDesignator As Byte
    Public Property SecondaryRWNumber As Byte
    Public Property SecondaryRWDesignator As Byte
    Public Property PrimaryILSId_ICAO As String
    Public Property SecondaryILSId_ICAO As String
    Public Property Longitude As Single
    Public Property Latitude As Single
    Public Property Elevation As Single
    Public Property Length As Single
    Public Property Width As Single
    Public Property Heading As Single
    Public Property PatternAltitude As Single
    Public Property PrimaryTakeoff As Boolean
    Public Property PrimaryLanding As Boolean
    Public Property PrimaryPattern As String
    Public Property SecondaryTakeoff As Boolean
    Public Property SecondaryLanding As Boolean
    Public Property SecondaryPattern As String


End Class

Public Class RunwayStart

    Public Property RWNumber As Byte
    Public Property RWDesignator As Byte
    Public Property Longitude As Single
    Public Property Latitude As Single
    Public Property Elevation As Single
    Public Property Heading As Single

End Class


Public Class ApproachRunway

    '----------------{ PROPERTIES }----------------

    Public Property Approaches_Id As Integer


    Public Property Runways_Id As Integer
    '----------------------------------------------

End Class


Public Class AirwayAirwaySegment

    '----------------{ PROPERTIES }----------------

    Public Property Airways_Id As Integer

    Public Property Segments_Id As Integer
    '----------------------------------------------

End Class

''' <summary>
''' Every helper masks with And and never shifts, so the kept bits stay at their original positions
''' in the result.
''' </summary>
Public Class BitPlayer 'The Bit Player


    ''' <summary>
    ''' Returns bits 8–15 still in place, not the byte value: 0x1234 gives 0x1200, not 0x12.
    ''' </summary>
    Public Shared Function HiByte(ByVal Input As Int32) As Int32


        Return (Input And &HFF00)

    End Function
    Public Shared Function LoByte(ByVal Input As Int32) As Int32


        Return (Input And &HFF)

    End Function

    ''' <summary>
    ''' The L suffix makes the mask a positive 64-bit value, so bits 16–31 are kept and bits 32 and
    ''' up are cleared: 0x1_2345_6789 gives 0x2345_0000.
    ''' </summary>
    Public Shared Function HiWord(ByVal input As Int64) As Int64

        Return (input And &HFFFF0000L)

    End Function

    ''' <summary>
    ''' Keeps only bits 0–15, so 0x1_2345_6789 gives 0x6789.
    ''' </summary>
    Public Shared Function LoWord(ByVal input As Int64) As Int64

        Return (input And &HFFFF)

    End Function
    ''' <summary>
    ''' Each LoN function keeps the lowest N bits: Lo7Bits(0xC5) drops only the top bit and gives
    ''' 0x45.
    ''' </summary>
    Public Shared Function Lo7Bits(ByVal Byt As Byte) As Byte

        Return (Byt And &H7F)

    End Function

    Public Shared Function Lo6Bits(ByVal Byt As Byte) As Byte

        Return (Byt And &H3F)

    End Function

    Public Shared Function Lo5Bits(ByVal Byt As Byte) As Byte

        Return (Byt And &H1F)

    End Function

    Public Shared Function Lo4Bits(ByVal Byt As Byte) As Byte

        Return (Byt And &HF)

    End Function

    Public Shared Function Lo3Bits(ByVal Byt As Byte) As Byte

        Return (Byt And &H7)

    End Function

    Public Shared Function Lo2Bits(ByVal Byt As Byte) As Byte

        Return (Byt And 3)

    End Function

    Public Shared Function Lo1Bits(ByVal Byt As Byte) As Byte

        Return (Byt And 1)

    End Function

    ''' <summary>
    ''' Each HiN function keeps the top N bits in place: Hi3Bits(0xC5) gives 0xC0, and Hi7Bits
    ''' clears only bit 0.
    ''' </summary>
    Public Shared Function Hi7Bits(ByVal Byt As Byte) As Byte

        Return (Byt And &HFE)

    End Function

    Public Shared Function Hi6Bits(ByVal Byt As Byte) As Byte

        Return (Byt And &HFC)

    End Function

    Public Shared Function Hi5Bits(ByVal Byt As Byte) As Byte

        Return (Byt And &HF8)

    End Function

    Public Shared Function Hi4Bits(ByVal Byt As Byte) As Byte

        Return (Byt And &HF0)

    End Function

    Public Shared Function Hi3Bits(ByVal Byt As Byte) As Byte

        Return (Byt And &HE0)

    End Function

    Public Shared Function Hi2Bits(ByVal Byt As Byte) As Byte

        Return (Byt And &HC0)

    End Function

    Public Shared Function Hi1Bits(ByVal Byt As Byte) As Byte

        Return (Byt And &H80)

    End Function

End Class
