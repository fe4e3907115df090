' Parses a JSON array of driver points entries into clsDriverPoints objects, and decides whether a
' freshly read list differs from the one held in lstLastSentPointsValues. ReadDriverPointsFromJSON
' walks the array up to a configurable number of entries and copies each named JSON property, as a
' string, into a new clsDriverPoints. It also builds a graphics name from the driver's cleaned
' first and last names. NeedToTransmit_PointsValues then compares such a list against
' lstLastSentPointsValues position by position, reading every public property through reflection.
Imports System.Runtime.InteropServices
Imports System.Management
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends parsed entries to the caller's lstPntLdrs rather than replacing its contents, and
    ''' returns nothing. Malformed JSON adds no entries and raises no error; only the LOG call marks
    ''' that parsing started.
    ''' </summary>
    Private Sub ReadDriverPointsFromJSON(ByVal JSON As String, ByRef lstPntLdrs As List(Of clsDriverPoints))

        LOG("Parsing JSON", False)

        ' Set by a failed parse or by any SelectToken call that throws. It is never reset inside
        ' the method, so after the first failure every later field of this entry and of later
        ' entries is skipped, though those entries are still added.
        Dim blnErrorEncountered As Boolean = False          'when processing JSON
        Dim objJToken As JToken
        Dim oArr As JArray

        Dim intSize_PointsLeaders As Integer

        ' If parsing throws, oArr stays Nothing and the flag is set, so the guard below skips the
        ' whole read.
        Try
            oArr = JArray.Parse(JSON)
        Catch ex As Exception
            blnErrorEncountered = True
        End Try

        ' Defaults to 4 entries. The setting overrides this only when it is positive, so a setting
        ' of 0 or less, or no settings object at all, keeps 4.
        intSize_PointsLeaders = 4
        If _Settings IsNot Nothing Then
            If _Settings.DriverPoints_MaxNumberOfPointsLeaders > 0 Then
                intSize_PointsLeaders = _Settings.DriverPoints_MaxNumberOfPointsLeaders
            End If
        End If

        ' An empty array such as "[]" passes parsing but adds nothing, and _PointsLeaders is then
        ' left uncleared.
        If (blnErrorEncountered = False) AndAlso (oArr IsNot Nothing) AndAlso (oArr.Count > 0) Then

            ' _PointsLeaders is emptied only when there is at least one entry to read; the parsed
            ' entries themselves go into lstPntLdrs.
            _PointsLeaders.Clear()

            Dim i As Integer = 0
            ' A maximum of 4 reads indices 0 to 3, which is up to four entries.
            For i = 0 To intSize_PointsLeaders - 1

                Dim strSuffix As String

                ' Caps the read at the smaller of the array length and the limit. With 2 entries
                ' and a limit of 4, i = 2 and 3 fail this test, so 2 entries are added.
                If oArr.Count > i Then

                    Dim tmpPointsLeader As New clsDriverPoints

                    Try
                        ' SelectToken returns Nothing when the property is absent, so a missing
                        ' key leaves that field at the clsDriverPoints default. Every value is
                        ' stored through ToString, booleans and numbers included.
                        objJToken = oArr.Item(i).SelectToken("$.points_position")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_PointsPosition = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.is_in_chase")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_IsInChase = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.is_points_eligible")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_IsPointsEligible = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.is_rookie")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_IsRookie = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.car_number")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_CarNumber = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.driver_id")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Driver_ID = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.first_name")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Driver_FirstName = objJToken.ToString
                        ' Names are passed through CleanOddCharacters before they are used to look
                        ' up the headshot name below.
                        CleanOddCharacters(tmpPointsLeader.PTS_Driver_FirstName)
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.last_name")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Driver_LastName = objJToken.ToString
                        CleanOddCharacters(tmpPointsLeader.PTS_Driver_LastName)
                    End If

                    ' Reset for each entry so that one driver's suffix cannot carry over to the
                    ' next.
                    strSuffix = ""
                    Try
                        objJToken = oArr.Item(i).SelectToken("$.driver_suffix")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        strSuffix = objJToken.ToString
                        CleanOddCharacters(strSuffix)
                    End If
                    ' A non-blank suffix is joined to the last name with an underscore. For
                    ' example, last name "Smith" with suffix " Jr " becomes "Smith_Jr".
                    If strSuffix.Trim <> "" Then
                        tmpPointsLeader.PTS_Driver_LastName = (tmpPointsLeader.PTS_Driver_LastName) + "_" + (strSuffix.Trim)
                    End If

                    Dim strHeadshotFileName As String = ""
                    ' The headshot lookup runs only when both names are non-blank, and it receives
                    ' the suffix-extended last name.
                    If (tmpPointsLeader.PTS_Driver_FirstName.Trim <> "") And (tmpPointsLeader.PTS_Driver_LastName.Trim <> "") Then
                        Call ReturnHeadshotImageName(tmpPointsLeader.PTS_Driver_FirstName.Trim, tmpPointsLeader.PTS_Driver_LastName.Trim, strHeadshotFileName)
                    End If

                    ' When no name comes back, PTS_DriverNameForGraphics keeps its default value.
                    If strHeadshotFileName <> "" Then tmpPointsLeader.PTS_DriverNameForGraphics = strHeadshotFileName

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.points")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Points = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.bonus_points")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Bonus_Points = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.delta_next")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Delta_Next = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.delta_leader")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Delta_Leader = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.poles")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Poles = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.wins")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Wins = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.stage_1_winner")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Stage_1_Winner = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.stage_2_winner")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Stage_2_Winner = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.stage_3_winner")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Stage_3_Winner = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.stage_1_points")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Stage_1_Points = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.stage_2_points")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Stage_2_Points = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.stage_3_points")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Stage_3_Points = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.points_earned_this_race")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_PointsEarnedThisRace = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.top_5")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Top5s = objJToken.ToString
                    End If

                    Try
                        objJToken = oArr.Item(i).SelectToken("$.top_10")
                    Catch ex As Exception
                        blnErrorEncountered = True
                    End Try
                    If (blnErrorEncountered = False) And (objJToken IsNot Nothing) Then
                        tmpPointsLeader.PTS_Top10s = objJToken.ToString
                    End If

                    ' The entry is added even when some of its fields were missing or skipped
                    ' after an error.
                    lstPntLdrs.Add(tmpPointsLeader)

                End If


            Next

        End If


    End Sub

    ''' <summary>
    ''' Returns True when NewValues should be sent because it differs from lstLastSentPointsValues
    ''' in length, element type or any public property value. Elements are compared by position, so
    ''' the same drivers in a different order count as a change.
    ''' </summary>
    Private Function NeedToTransmit_PointsValues(NewValues As List(Of clsDriverPoints)) As Boolean

        ' An empty new list never triggers a send, even if the last sent list had entries.
        If NewValues.Count > 0 Then
            ' With no previous list, any non-empty list is sent.
            If lstLastSentPointsValues IsNot Nothing Then
                ' A change in entry count, for example 4 against 3, returns True without comparing
                ' any values.
                If NewValues.Count = lstLastSentPointsValues.Count Then
                    Dim i As Integer = 0
                    For i = 0 To NewValues.Count - 1
                        Dim valuesToSend As clsDriverPoints = NewValues(i)
                        Dim lastValue As clsDriverPoints = lstLastSentPointsValues(i)

                        Dim value1Name As String = ""
                        Dim value2Name As String = ""
                        ' Type names are compared first because properties are read from both
                        ' objects using the first object's type.
                        value1Name = valuesToSend.GetType.ToString.Trim
                        value2Name = lastValue.GetType.ToString.Trim

                        If value1Name = value2Name Then
                            'get ready to compar values
                            Dim objProps() As System.Reflection.PropertyInfo
                            ' GetProperties returns every public property of the type, including
                            ' any not filled from JSON, so a change in any of them triggers a
                            ' send.
                            objProps = valuesToSend.GetType.GetProperties()

                            Dim objVal1 As Object, objVal2 As Object, blnMatchFound As Boolean = False
                            Dim pi As System.Reflection.PropertyInfo

                            For Each pi In objProps
                                objVal1 = pi.GetValue(valuesToSend, Nothing)
                                objVal2 = pi.GetValue(lastValue, Nothing)

                                ' The first differing property ends the scan. If only PTS_Points
                                ' differs, for example "1200" against "1195", the loop exits at
                                ' that property and the function returns True.
                                If objVal2 <> objVal1 Then
                                    blnMatchFound = True
                                    Exit For
                                End If
                            Next

                            If blnMatchFound Then Return True
                        Else
                            'different types, we should send this
                            Return True
                        End If
                    Next
                    ' Reached only when every element matched on type and on all properties.
                    Return False
                Else
                    'different lengths, unusual circumstance
                    Return True
                End If
            Else
                'no last value
                Return True
            End If
        Else
            ' Reached when NewValues is empty.
            Return False
        End If

    End Function

End Class
