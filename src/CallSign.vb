' Holds the user's call-sign settings, reads them from and writes them to the application settings
' store through gAppDataMgr, and builds spoken call-sign strings from them. TailCallSign, ht,
' FullCallSign and ShortCallSign each build their text on first read and cache it in a private
' field. Later changes to Type, Call_Sign, FlightTailNumber or IsHeavy do not show in that text
' until Init or Load empties those caches. The Set methods change only Call_Sign, either directly
' or by looking the call sign up in the airline list.
Imports P2A2021
Imports System.Xml.Serialization

Public Class CallSign


    Private _airline As Airline
    Public Property Type As CallSignType = CallSignType.GA
    Public Property Call_Sign As String
    Public Property FlightTailNumber As String
    Public Property IsHeavy As Boolean
    Public Property AirlineCode As String

    ''' <summary>
    ''' Caches for FullCallSign, TailCallSign, ht and ShortCallSign in that order; an empty value
    ''' means the text is rebuilt on the next read.
    ''' </summary>
    Private _strFull As String
    Private _strTail As String
    Private _strFullTC As String
    Private _strShortCS As String

    ''' <summary>
    ''' XmlIgnore keeps the Airline object out of XML serialization.
    ''' </summary>
    <XmlIgnore()> Public Property Airline As Airline
        Get
            Return _airline
        End Get
        Set(value As Airline)
            _airline = value
        End Set
    End Property

    ''' <summary>
    ''' Empties the caches so the next reads rebuild from the current property values.
    ''' </summary>
    Public Sub Init()
        _strFull = ""
        _strFullTC = ""
        _strShortCS = ""
        _strTail = ""
    End Sub
    Public Sub Load()
        ' Without a settings store, the properties keep their current values and only the defaults
        ' at the end of this method apply.
        If gAppDataMgr Is Nothing = False Then
            Me._strFull = ""
            Me._strFullTC = ""
            Me._strShortCS = ""
            Me._strTail = ""
            Dim str As String = gAppDataMgr.GetValue(CallSignSettingKey.CallSignType, "")
            If String.IsNullOrEmpty(str) Then
                Type = CallSignType.GA
            Else
                ' Val reads the leading number of the stored text, so "2" gives 2, which converts
                ' to the enum value that SaveToAppData stored as an integer.
                Type = Val(str)
            End If

            ' AirlineCode is read only for airline call signs; for other types it keeps whatever
            ' it already held.
            If Type = CallSignType.Airline Then
                AirlineCode = gAppDataMgr.GetValue(CallSignSettingKey.AirlineCode, "").ToUpper
            End If

            Dim bo As Boolean? = gAppDataMgr.GetBooleanValue(CallSignSettingKey.IsHeavy, False)
            ' A missing stored flag comes back as Nothing and counts as not heavy.
            If bo Is Nothing Then
                IsHeavy = False
            Else
                IsHeavy = bo
            End If

            Call_Sign = gAppDataMgr.GetValue(CallSignSettingKey.Call_Sign, "")
            FlightTailNumber = gAppDataMgr.GetValue(CallSignSettingKey.FlightTailNumber, "")

        End If
        ' These defaults apply with or without a settings store, so the string properties start
        ' from non-empty parts.
        If String.IsNullOrEmpty(Call_Sign) Then Call_Sign = DefaultCallSign
        If String.IsNullOrEmpty(_FlightTailNumber) Then _FlightTailNumber = "SIM"
    End Sub

    Public Sub SetCall_SignFromAirlineCode(tCode As String)
        ' The match on the ICAO code is exact and case-sensitive, and the first match wins. If
        ' nothing matches, Call_Sign stays unchanged. The caches are not emptied here.
        Dim c = modP2ADataGlobal.Airlines.Where(Function(a) a.ICAO_Code = tCode) _
            .Select(Function(a) a).FirstOrDefault
        If c IsNot Nothing Then
            Me.Call_Sign = c.CallSign
        End If

    End Sub

    ''' <summary>
    ''' Takes the call sign of the airline whose ICAO code begins the given ICAO flight code (e.g.
    ''' "BAW" of "BAW123"), without regard to case. If none match, Call_Sign stays unchanged.
    ''' </summary>
    Public Sub SetCall_SignFromIcaoCode(tIcaoCode As String)
        Dim code As String = If(tIcaoCode, "").Trim.ToUpper
        ' Only the airline prefix is kept, so " baw123 " becomes "BAW123" and then "BAW".
        If code.Length > 3 Then code = code.Substring(0, 3)
        If code.Length = 0 Then Return
        ' Airlines without an ICAO code are skipped, so ToUpper is never called on Nothing.
        Dim c = modP2ADataGlobal.Airlines.FirstOrDefault(Function(a) a.ICAO_Code IsNot Nothing AndAlso a.ICAO_Code.ToUpper = code)
        If c IsNot Nothing Then
            Me.Call_Sign = c.CallSign
        End If
    End Sub

    Friend Sub SetCallSign(tCallSign As String)
        Me.Call_Sign = tCallSign
    End Sub

    Public Sub SaveToAppData()

        ' Type is stored as an integer, which Load turns back into the enum with Val.
        gAppDataMgr.SetValue(CallSignSettingKey.CallSignType, CType(Me.Type, Integer), True)
        gAppDataMgr.SetBooleanValue(CallSignSettingKey.IsHeavy, Me.IsHeavy, True)
        gAppDataMgr.SetValue(CallSignSettingKey.Call_Sign, Me.Call_Sign, True)
        gAppDataMgr.SetValue(CallSignSettingKey.FlightTailNumber, Me.FlightTailNumber, True)
        gAppDataMgr.SetValue(CallSignSettingKey.AirlineCode, Me.AirlineCode, True)

        ' Writes the settings store once, after all five values are set.
        gAppDataMgr.SaveAppSettings()
    End Sub


    Public ReadOnly Property TailCallSign As String
        Get
            If String.IsNullOrEmpty(_strTail) Then
                ' A tail of "N12345" marked heavy gives "N12345 Heavy"; Call_Sign plays no part
                ' here.
                _strTail = Me.FlightTailNumber &
                          IIf(Me.IsHeavy = True, " Heavy", "")
            End If
            Return _strTail
        End Get
    End Property

    Public ReadOnly Property ht As String
        Get

            If String.IsNullOrEmpty(_strFullTC) Then
                Select Case Type
                    Case CallSignType.Airline
                        _strFullTC = Call_Sign & " " & FlightTailNumber &
                         IIf(IsHeavy = True, " Heavy", "")

                        Exit Select
                    Case CallSignType.Military
                        _strFullTC = Call_Sign & " " & FlightTailNumber &
                        IIf(IsHeavy = True, " Heavy", "")

                        Exit Select
                    Case Else
                        ' GA and any other non-airline, non-military type use only the last three
                        ' tail characters, so Call_Sign "Piper" with tail "N12345" gives "Piper
                        ' 345". A tail of two or fewer characters is used whole.
                        If Me.FlightTailNumber.Length > 2 Then
                            _strFullTC = Call_Sign _
                            & " " & Me.FlightTailNumber.Substring(Me.FlightTailNumber.Length - 3, 3) &
                      IIf(Me.IsHeavy = True, " Heavy", "")
                        Else
                            _strFullTC = Call_Sign _
                             & " " & Me.FlightTailNumber &
                            IIf(Me.IsHeavy = True, " Heavy", "")
                        End If
                        Exit Select


                End Select
            End If
            If String.IsNullOrEmpty(_strFullTC) Then _strFullTC = Me.DefaultCallSign

            Return _strFullTC
        End Get
    End Property

    Public ReadOnly Property FullCallSign As String
        Get
            If String.IsNullOrEmpty(_strFull) Then
                Select Case Type
                    Case CallSignType.Airline
                        ' Every type gives the whole tail here, so "Speedbird" with "123" and
                        ' heavy gives "Speedbird 123 Heavy".
                        _strFull = Call_Sign & " " & FlightTailNumber &
                         IIf(IsHeavy = True, " Heavy", "")
                        Exit Select
                    Case CallSignType.Military
                        _strFull = Call_Sign & " " & FlightTailNumber &
                        IIf(IsHeavy = True, " Heavy", "")
                        Exit Select
                    Case Else
                        _strFull = Call_Sign & " " & FlightTailNumber &
                      IIf(IsHeavy = True, " Heavy", "")
                        Exit Select
                End Select
            End If
            Return _strFull
        End Get
    End Property

    Public ReadOnly Property ShortCallSign As String
        Get
            If String.IsNullOrEmpty(_strShortCS) Then

                Select Case Type
                    Case CallSignType.Airline
                        _strShortCS = FlightTailNumber &
                          IIf(IsHeavy = True, " Heavy", "")

                        Exit Select

                    Case CallSignType.Military
                        _strShortCS = FlightTailNumber &
                        IIf(IsHeavy = True, " Heavy", "")

                        Exit Select
                    Case Else
                        ' This trims the tail the same way ht does, but without Call_Sign, so
                        ' "N12345" gives "345".
                        If Me.FlightTailNumber.Length > 2 Then
                            _strShortCS = FlightTailNumber.Substring(FlightTailNumber.Length - 3, 3) &
                      IIf(Me.IsHeavy = True, " Heavy", "")
                        Else
                            _strShortCS = FlightTailNumber &
                          IIf(Me.IsHeavy = True, " Heavy", "")
                        End If
                        Exit Select

                End Select
            End If
            Return _strShortCS
        End Get
    End Property

    Public ReadOnly Property DefaultCallSign As String
        Get
            ' Load uses this when no call sign is stored, and ht falls back to it when its text is
            ' empty.
            Return "Piper Cub"
        End Get
    End Property

End Class
