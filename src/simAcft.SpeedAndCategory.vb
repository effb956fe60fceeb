''' <summary>
''' The user aircraft's target speed and approach category.
''' </summary>
Partial Public Class simAcft

    ''' <summary>Speed in knots the aircraft is to fly (set by ATC instructions, e.g. 190 on approach).</summary>
    Public Property TargetSpeed As Integer
        Get
            Return mTargetSpeed
        End Get
        Set(value As Integer)
            If mTargetSpeed <> value Then
                mTargetSpeed = value
                OnPropertyChanged(NameOf(TargetSpeed))
            End If
        End Set
    End Property
    Private mTargetSpeed As Integer

    ''' <summary>
    ''' Approach category from the simulator's engine type and weight: pistons A (B above 6000 lb),
    ''' turboprops B (C above 40000 lb), jets C (D from 300000 lb).
    ''' </summary>
    Public ReadOnly Property Category As AircraftCategory
        Get
            Select Case EngineType
                Case EngineType.Jet
                    Return If(Weight >= 300000, AircraftCategory.D, AircraftCategory.C)
                Case EngineType.Turboprop
                    Return If(Weight > 40000, AircraftCategory.C, AircraftCategory.B)
                Case EngineType.Piston
                    Return If(Weight > 6000, AircraftCategory.B, AircraftCategory.A)
                Case Else
                    Return AircraftCategory.A
            End Select
        End Get
    End Property

End Class

''' <summary>ICAO aircraft approach categories (by threshold speed: A slowest to E fastest).</summary>
Public Enum AircraftCategory As Integer
    A = 1
    B = 2
    C = 3
    D = 4
    E = 5
End Enum
