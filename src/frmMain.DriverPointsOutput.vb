' Turns a ranked list of driver points records into text commands for the render engines and
' queues them, and loads a saved points JSON file as an alternative to timed API polling.
' Transmit_PointsLeaders walks the first few leaders. For each one it compares every field enabled
' in _Settings with the record at the same index in lstLastSentPointsValues. It joins only the
' changed fields into one string and appends that string to both lstVizCommands and
' lstVizCommandsToLog. It reads lstLastSentPointsValues but never writes to it. The menu handler
' stops tmrReadDriverPoints before it reads a file and passes the text to ProcessPointsJSON.
Imports System.Net.Sockets
Imports System.Threading
Imports System.IO
Imports Newtonsoft.Json

Partial Public Class frmMain
    Inherits Form



    ''' <summary>
    ''' Builds at most one command string per leader slot and appends it to the shared command and
    ''' log lists; nothing is sent from here. The index into Values is the leader's slot, so the
    ''' list is expected in standings order. Slot i is always compared against
    ''' lstLastSentPointsValues(i), which means a reordering shows up as changed fields in every
    ''' slot it touches.
    ''' </summary>
    Private Sub Transmit_PointsLeaders(ByVal Values As List(Of clsDriverPoints))

        'Created: 17 Apr 2014
        'Purpose: Send out various values for Points Leaders to various 
        '         Viz Engines (RT and SMM)


        'Don't exceed this amount... 
        Dim imaxPosition As Integer = 4

        ' Loop index into Values and lstLastSentPointsValues; despite its name it only ever holds
        ' whole slot numbers from 0 upward.
        Dim iSafeDecimal As Integer

        ' When _Settings is Nothing, or its limit is zero or negative, the limit stays at the
        ' built-in 4.
        If _Settings IsNot Nothing Then

            ' A positive setting replaces the default outright, e.g. a value of 6 makes the loop
            ' run over indices 0 to 5 and produce keys PTS1 to PTS6. Indices past Values.Count are
            ' skipped inside the loop, so a large limit with a short list builds no extra
            ' commands.
            If _Settings.DriverPoints_MaxNumberOfPointsLeaders > 0 Then

                'Assign the user-designated value

                imaxPosition = _Settings.DriverPoints_MaxNumberOfPointsLeaders

            End If

        End If

        ' The For statement sets the index again, so this assignment has no effect on the loop.
        iSafeDecimal = 0


        ' With the default of 4 the loop covers indices 0 through 3, which is four leaders.
        For iSafeDecimal = 0 To imaxPosition - 1

            ' ss collects every changed-field command for the current leader only. It is declared
            ' inside the loop, so each leader yields its own separate entry in the command lists.
            Dim ss As String

            ' Starting from an empty string matters, because the empty check at the end decides
            ' whether anything is queued for this leader.
            ss = ""

            'First, append the commands for the values being shared via Viz Command Strings ("VCS")

            If Values.Count > iSafeDecimal Then

                ' A Nothing entry in Values produces no commands for that slot, and the loop moves
                ' on to the next index.
                If Values(iSafeDecimal) IsNot Nothing Then


                    'Safe to reference this value

                    Dim iPts_PointValue As Integer = iSafeDecimal + 1

                    ' Every field block below follows the same rule: it is skipped entirely when
                    ' its setting is off. When on, it sends if there is no earlier record at this
                    ' index, or if the new text differs from the earlier one. Otherwise it stays
                    ' silent.
                    Dim bSendThis_PTS_PointsPosition As Boolean = False


                    'Check each value in the object

                    If _Settings.DriverPoints_VBL_PointsPosition = True Then

                        ' Example: on the first call lstLastSentPointsValues may be empty, so
                        ' Count 0 is not greater than 0 and every enabled field of every leader is
                        ' sent. Once it holds three records, slot 3 (index 3) still sends
                        ' everything while slots 0 to 2 send only differences.
                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            ' This is VB string comparison of the raw values, before any Trim.
                            ' Text that differs only in surrounding spaces counts as changed and
                            ' is resent with identical trimmed text. Under VB rules, Nothing and
                            ' an empty string compare as equal.
                            If Values(iSafeDecimal).PTS_PointsPosition <> lstLastSentPointsValues(iSafeDecimal).PTS_PointsPosition Then
                                ' Marks the field for sending; the earlier record's value is only
                                ' read here, never updated.
                                bSendThis_PTS_PointsPosition = True
                            Else
                                bSendThis_PTS_PointsPosition = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_PointsPosition = True
                        End If


                        If bSendThis_PTS_PointsPosition = True Then

                            Dim ssPoints_PointsPosition As String = ""

                            ' Command format is "/SMM/PTS", the 1-based slot, a dot, the field
                            ' key, a pipe, then the trimmed value and a Chr(0). For index 0 with
                            ' value " 1 " this gives "/SMM/PTS1.points-position|1" followed by
                            ' Chr(0). The trailing Chr(0) marks where one command ends once
                            ' several are joined in ss.
                            ssPoints_PointsPosition = "/SMM/PTS" & iPts_PointValue.ToString & ".points-position|" & Values(iSafeDecimal).PTS_PointsPosition.Trim & Chr(0)
                            ' Appending keeps the fixed block order inside ss. Example: if only
                            ' position and points changed for slot 2, ss becomes
                            ' "/SMM/PTS2.points-position|2", a Chr(0), "/SMM/PTS2.points|1050",
                            ' and a Chr(0).
                            ss = ss & ssPoints_PointsPosition

                        End If

                    End If

                    '========================================================================
                    'Driver ID
                    Dim bSendThis_PTS_DriverID As Boolean = False
                    bSendThis_PTS_DriverID = False


                    'Check each value in the object

                    If _Settings.DriverPoints_VBL_DriverID = True Then

                        ' Same index rule as the position block: a missing earlier record means
                        ' driver_id is sent regardless of its value.
                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            ' Compares the driver identifier for this slot, so a different driver
                            ' moving into the slot resends the id even if other fields match.
                            If Values(iSafeDecimal).PTS_Driver_ID <> lstLastSentPointsValues(iSafeDecimal).PTS_Driver_ID Then
                                bSendThis_PTS_DriverID = True
                            Else
                                bSendThis_PTS_DriverID = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_DriverID = True
                        End If


                        If bSendThis_PTS_DriverID = True Then

                            Dim ssPoints_DriverID As String = ""

                            ' Uses the key driver_id with an underscore, unlike points-position
                            ' above, which uses a hyphen; receivers match these keys literally.
                            ssPoints_DriverID = "/SMM/PTS" & iPts_PointValue.ToString & ".driver_id|" & Values(iSafeDecimal).PTS_Driver_ID.Trim & Chr(0)
                            ss = ss & ssPoints_DriverID

                        End If

                    End If


                    '========================================================================
                    'First Name
                    Dim bSendThis_PTS_FirstName As Boolean = False

                    ' First-name output is controlled by DriverPoints_VBL_FirstName and sent under
                    ' the key first_name.
                    If _Settings.DriverPoints_VBL_FirstName = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            ' A changed first name alone is enough to resend it, even when the
                            ' last name for the slot is unchanged.
                            If Values(iSafeDecimal).PTS_Driver_FirstName <> lstLastSentPointsValues(iSafeDecimal).PTS_Driver_FirstName Then
                                bSendThis_PTS_FirstName = True
                            Else
                                bSendThis_PTS_FirstName = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_FirstName = True
                        End If


                        If bSendThis_PTS_FirstName = True Then

                            Dim ssPoints_First_Name As String = ""

                            ssPoints_First_Name = "/SMM/PTS" & iPts_PointValue.ToString & ".first_name|" & Values(iSafeDecimal).PTS_Driver_FirstName.Trim & Chr(0)
                            ss = ss & ssPoints_First_Name

                        End If

                    End If

                    '========================================================================
                    'Last Name
                    Dim bSendThis_PTS_LastName As Boolean = False

                    ' Last-name output is controlled by DriverPoints_VBL_LastName and sent under
                    ' the key last_name.
                    If _Settings.DriverPoints_VBL_LastName = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Driver_LastName <> lstLastSentPointsValues(iSafeDecimal).PTS_Driver_LastName Then
                                bSendThis_PTS_LastName = True
                            Else
                                bSendThis_PTS_LastName = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_LastName = True
                        End If


                        If bSendThis_PTS_LastName = True Then

                            Dim ssPoints_Last_Name As String = ""

                            ssPoints_Last_Name = "/SMM/PTS" & iPts_PointValue.ToString & ".last_name|" & Values(iSafeDecimal).PTS_Driver_LastName.Trim & Chr(0)
                            ss = ss & ssPoints_Last_Name


                        End If

                    End If


                    '========================================================================
                    'Car Number
                    Dim bSendThis_PTS_CarNumber As Boolean = False

                    ' Car number is controlled by DriverPoints_VBL_CarNumber and is compared as
                    ' text. A change from "9" to "09" therefore counts as different and is resent.
                    If _Settings.DriverPoints_VBL_CarNumber = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_CarNumber <> lstLastSentPointsValues(iSafeDecimal).PTS_CarNumber Then
                                bSendThis_PTS_CarNumber = True
                            Else
                                bSendThis_PTS_CarNumber = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_CarNumber = True
                        End If


                        If bSendThis_PTS_CarNumber = True Then

                            Dim ssPoints_Car_Number As String = ""

                            ' The car number is sent as its trimmed text under car_number, with no
                            ' numeric formatting applied.
                            ssPoints_Car_Number = "/SMM/PTS" & iPts_PointValue.ToString & ".car_number|" & Values(iSafeDecimal).PTS_CarNumber.Trim & Chr(0)
                            ss = ss & ssPoints_Car_Number


                        End If

                    End If


                    '========================================================================
                    'Is_In_Chase
                    Dim bSendThis_PTS_IsInChase As Boolean = False

                    ' Controlled by DriverPoints_VBL_IsInChase. The value is handled as text
                    ' throughout: it is compared with <> and sent after Trim.
                    If _Settings.DriverPoints_VBL_IsInChase = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_IsInChase <> lstLastSentPointsValues(iSafeDecimal).PTS_IsInChase Then
                                bSendThis_PTS_IsInChase = True
                            Else
                                bSendThis_PTS_IsInChase = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_IsInChase = True
                        End If


                        If bSendThis_PTS_IsInChase = True Then

                            Dim ssPoints_is_in_chase As String = ""

                            ' Key is is_in_chase; the value's text is passed through unchanged
                            ' apart from Trim.
                            ssPoints_is_in_chase = "/SMM/PTS" & iPts_PointValue.ToString & ".is_in_chase|" & Values(iSafeDecimal).PTS_IsInChase.Trim & Chr(0)
                            ss = ss & ssPoints_is_in_chase

                        End If

                    End If

                    '========================================================================
                    'Is_Points_Eligible
                    Dim bSendThis_PTS_IsPointsEligible As Boolean = False

                    ' Controlled by DriverPoints_VBL_IsPointsEligible and sent under
                    ' is_points_eligible.
                    If _Settings.DriverPoints_VBL_IsPointsEligible = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_IsPointsEligible <> lstLastSentPointsValues(iSafeDecimal).PTS_IsPointsEligible Then
                                bSendThis_PTS_IsPointsEligible = True
                            Else
                                bSendThis_PTS_IsPointsEligible = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_IsPointsEligible = True
                        End If


                        If bSendThis_PTS_IsPointsEligible = True Then

                            Dim ssPoints_is_points_eligible As String = ""

                            ssPoints_is_points_eligible = "/SMM/PTS" & iPts_PointValue.ToString & ".is_points_eligible|" & Values(iSafeDecimal).PTS_IsPointsEligible.Trim & Chr(0)
                            ss = ss & ssPoints_is_points_eligible

                        End If

                    End If


                    '========================================================================
                    'Is_Rookie
                    Dim bSendThis_PTS_IsRookie As Boolean = False

                    ' Controlled by DriverPoints_VBL_IsRookie and sent under is_rookie.
                    If _Settings.DriverPoints_VBL_IsRookie = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_IsRookie <> lstLastSentPointsValues(iSafeDecimal).PTS_IsRookie Then
                                bSendThis_PTS_IsRookie = True
                            Else
                                bSendThis_PTS_IsRookie = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_IsRookie = True
                        End If


                        If bSendThis_PTS_IsRookie = True Then

                            Dim ssPoints_is_rookie As String = ""

                            ssPoints_is_rookie = "/SMM/PTS" & iPts_PointValue.ToString & ".is_rookie|" & Values(iSafeDecimal).PTS_IsRookie.Trim & Chr(0)
                            ss = ss & ssPoints_is_rookie

                        End If

                    End If


                    '========================================================================
                    'Driver_Name4gfx
                    Dim bSendThis_PTS_Driver_Name4gfx As Boolean = False

                    ' The setting is named NameForGFX, but it drives the property
                    ' PTS_DriverNameForGraphics. The value goes out under the key driver_name4gfx.
                    If _Settings.DriverPoints_VBL_NameForGFX = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_DriverNameForGraphics <> lstLastSentPointsValues(iSafeDecimal).PTS_DriverNameForGraphics Then
                                bSendThis_PTS_Driver_Name4gfx = True
                            Else
                                bSendThis_PTS_Driver_Name4gfx = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_Driver_Name4gfx = True
                        End If


                        If bSendThis_PTS_Driver_Name4gfx = True Then

                            Dim ssPoints_driver_name4gfx As String = ""

                            ' Keep the key spelled driver_name4gfx when editing; it does not
                            ' follow the property name.
                            ssPoints_driver_name4gfx = "/SMM/PTS" & iPts_PointValue.ToString & ".driver_name4gfx|" & Values(iSafeDecimal).PTS_DriverNameForGraphics.Trim & Chr(0)
                            ss = ss & ssPoints_driver_name4gfx

                        End If

                    End If


                    '========================================================================
                    'Points
                    Dim bSendThis_PTS_Points As Boolean = False

                    ' Points total is controlled by DriverPoints_VBL_Points and sent under the
                    ' plain key points.
                    If _Settings.DriverPoints_VBL_Points = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            ' Compared as text, so "1050" and "1,050" would count as a change even
                            ' though they mean the same number.
                            If Values(iSafeDecimal).PTS_Points <> lstLastSentPointsValues(iSafeDecimal).PTS_Points Then
                                bSendThis_PTS_Points = True
                            Else
                                bSendThis_PTS_Points = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_Points = True
                        End If


                        If bSendThis_PTS_Points = True Then

                            Dim ssPoints_points As String = ""

                            ssPoints_points = "/SMM/PTS" & iPts_PointValue.ToString & ".points|" & Values(iSafeDecimal).PTS_Points.Trim & Chr(0)
                            ss = ss & ssPoints_points

                        End If

                    End If


                    '========================================================================
                    'Delta_To_Cutoff
                    Dim bSendThis_PTS_Delta_To_Cutoff As Boolean = False

                    ' Controlled by DriverPoints_VBL_Delta_To_Cutoff. Note that the key built
                    ' below has no underscores.
                    If _Settings.DriverPoints_VBL_Delta_To_Cutoff = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Delta_To_Cutoff <> lstLastSentPointsValues(iSafeDecimal).PTS_Delta_To_Cutoff Then
                                bSendThis_PTS_Delta_To_Cutoff = True
                            Else
                                bSendThis_PTS_Delta_To_Cutoff = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_Delta_To_Cutoff = True
                        End If


                        If bSendThis_PTS_Delta_To_Cutoff = True Then

                            Dim ssPoints_deltatocutoff As String = ""

                            ' Key is deltatocutoff, written as one word, while the neighbouring
                            ' keys such as delta_next use underscores.
                            ssPoints_deltatocutoff = "/SMM/PTS" & iPts_PointValue.ToString & ".deltatocutoff|" & Values(iSafeDecimal).PTS_Delta_To_Cutoff.Trim & Chr(0)
                            ss = ss & ssPoints_deltatocutoff

                        End If

                    End If


                    '========================================================================
                    'Bonus_points
                    Dim bSendThis_PTS_Bonus_points As Boolean = False

                    ' Bonus points are controlled by DriverPoints_VBL_BonusPoints and sent under
                    ' bonus_points.
                    If _Settings.DriverPoints_VBL_BonusPoints = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Bonus_Points <> lstLastSentPointsValues(iSafeDecimal).PTS_Bonus_Points Then
                                bSendThis_PTS_Bonus_points = True
                            Else
                                bSendThis_PTS_Bonus_points = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_Bonus_points = True
                        End If


                        If bSendThis_PTS_Bonus_points = True Then

                            Dim ssPoints_bonus_points As String = ""

                            ssPoints_bonus_points = "/SMM/PTS" & iPts_PointValue.ToString & ".bonus_points|" & Values(iSafeDecimal).PTS_Bonus_Points.Trim & Chr(0)
                            ss = ss & ssPoints_bonus_points

                        End If

                    End If


                    '========================================================================
                    'Delta_Next
                    Dim bSendThis_PTS_Delta_Next As Boolean = False

                    ' Gap to the next driver is controlled by DriverPoints_VBL_DeltaNext and sent
                    ' under delta_next.
                    If _Settings.DriverPoints_VBL_DeltaNext = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Delta_Next <> lstLastSentPointsValues(iSafeDecimal).PTS_Delta_Next Then
                                bSendThis_PTS_Delta_Next = True
                            Else
                                bSendThis_PTS_Delta_Next = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_Delta_Next = True
                        End If


                        If bSendThis_PTS_Delta_Next = True Then

                            Dim ssPoints_delta_next As String = ""

                            ssPoints_delta_next = "/SMM/PTS" & iPts_PointValue.ToString & ".delta_next|" & Values(iSafeDecimal).PTS_Delta_Next.Trim & Chr(0)
                            ss = ss & ssPoints_delta_next

                        End If

                    End If


                    '========================================================================
                    'Poles
                    Dim bSendThis_PTS_Poles As Boolean = False

                    ' Pole count is controlled by DriverPoints_VBL_Poles and sent under poles.
                    If _Settings.DriverPoints_VBL_Poles = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Poles <> lstLastSentPointsValues(iSafeDecimal).PTS_Poles Then
                                bSendThis_PTS_Poles = True
                            Else
                                bSendThis_PTS_Poles = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_Poles = True
                        End If


                        If bSendThis_PTS_Poles = True Then

                            Dim ssPoints_poles As String = ""

                            ssPoints_poles = "/SMM/PTS" & iPts_PointValue.ToString & ".poles|" & Values(iSafeDecimal).PTS_Poles.Trim & Chr(0)
                            ss = ss & ssPoints_poles

                        End If

                    End If


                    '========================================================================
                    'Wins
                    Dim bSendThis_PTS_Wins As Boolean = False

                    ' Win count is controlled by DriverPoints_VBL_Wins and sent under wins.
                    If _Settings.DriverPoints_VBL_Wins = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Wins <> lstLastSentPointsValues(iSafeDecimal).PTS_Wins Then
                                bSendThis_PTS_Wins = True
                            Else
                                bSendThis_PTS_Wins = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_Wins = True
                        End If


                        If bSendThis_PTS_Wins = True Then

                            Dim ssPoints_wins As String = ""

                            ssPoints_wins = "/SMM/PTS" & iPts_PointValue.ToString & ".wins|" & Values(iSafeDecimal).PTS_Wins.Trim & Chr(0)
                            ss = ss & ssPoints_wins

                        End If

                    End If


                    '========================================================================
                    'Stage_1_Winner()
                    Dim bSendThis_PTS_Stage_1_Winner As Boolean = False

                    ' The setting is named Stage1Wins, but it governs PTS_Stage_1_Winner, which
                    ' goes out under stage_1_winner. The same pairing holds for stages 2 and 3
                    ' below.
                    If _Settings.DriverPoints_VBL_Stage1Wins = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Stage_1_Winner <> lstLastSentPointsValues(iSafeDecimal).PTS_Stage_1_Winner Then
                                bSendThis_PTS_Stage_1_Winner = True
                            Else
                                bSendThis_PTS_Stage_1_Winner = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_Stage_1_Winner = True
                        End If


                        If bSendThis_PTS_Stage_1_Winner = True Then

                            Dim ssPoints_stage_1_winner As String = ""

                            ssPoints_stage_1_winner = "/SMM/PTS" & iPts_PointValue.ToString & ".stage_1_winner|" & Values(iSafeDecimal).PTS_Stage_1_Winner.Trim & Chr(0)
                            ss = ss & ssPoints_stage_1_winner

                        End If

                    End If


                    '========================================================================
                    'Stage_2_Winner()
                    Dim bSendThis_PTS_Stage_2_Winner As Boolean = False

                    ' Stage 2 follows the stage 1 pattern: setting DriverPoints_VBL_Stage2Wins,
                    ' property PTS_Stage_2_Winner, key stage_2_winner.
                    If _Settings.DriverPoints_VBL_Stage2Wins = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Stage_2_Winner <> lstLastSentPointsValues(iSafeDecimal).PTS_Stage_2_Winner Then
                                bSendThis_PTS_Stage_2_Winner = True
                            Else
                                bSendThis_PTS_Stage_2_Winner = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_Stage_2_Winner = True
                        End If


                        If bSendThis_PTS_Stage_2_Winner = True Then

                            Dim ssPoints_stage_2_winner As String = ""

                            ssPoints_stage_2_winner = "/SMM/PTS" & iPts_PointValue.ToString & ".stage_2_winner|" & Values(iSafeDecimal).PTS_Stage_2_Winner.Trim & Chr(0)
                            ss = ss & ssPoints_stage_2_winner

                        End If

                    End If


                    '========================================================================
                    'Stage_3_Winner()
                    Dim bSendThis_PTS_Stage_3_Winner As Boolean = False

                    ' Stage 3 follows the same pattern with DriverPoints_VBL_Stage3Wins and the
                    ' key stage_3_winner.
                    If _Settings.DriverPoints_VBL_Stage3Wins = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Stage_3_Winner <> lstLastSentPointsValues(iSafeDecimal).PTS_Stage_3_Winner Then
                                bSendThis_PTS_Stage_3_Winner = True
                            Else
                                bSendThis_PTS_Stage_3_Winner = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_Stage_3_Winner = True
                        End If


                        If bSendThis_PTS_Stage_3_Winner = True Then

                            Dim ssPoints_stage_3_winner As String = ""

                            ssPoints_stage_3_winner = "/SMM/PTS" & iPts_PointValue.ToString & ".stage_3_winner|" & Values(iSafeDecimal).PTS_Stage_3_Winner.Trim & Chr(0)
                            ss = ss & ssPoints_stage_3_winner

                        End If

                    End If

                    '========================================================================
                    'stage_1_points()
                    Dim bSendThis_PTS_stage_1_points As Boolean = False

                    ' Stage points come next: the setting DriverPoints_VBL_Stage1Points controls
                    ' PTS_Stage_1_Points under the key stage_1_points.
                    If _Settings.DriverPoints_VBL_Stage1Points = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Stage_1_Points <> lstLastSentPointsValues(iSafeDecimal).PTS_Stage_1_Points Then
                                bSendThis_PTS_stage_1_points = True
                            Else
                                bSendThis_PTS_stage_1_points = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_stage_1_points = True
                        End If


                        If bSendThis_PTS_stage_1_points = True Then

                            Dim ssPoints_stage_1_points As String = ""

                            ssPoints_stage_1_points = "/SMM/PTS" & iPts_PointValue.ToString & ".stage_1_points|" & Values(iSafeDecimal).PTS_Stage_1_Points.Trim & Chr(0)
                            ss = ss & ssPoints_stage_1_points

                        End If

                    End If


                    '========================================================================
                    'stage_2_points()
                    Dim bSendThis_PTS_stage_2_points As Boolean = False

                    ' Same arrangement for stage 2 points, sent under stage_2_points.
                    If _Settings.DriverPoints_VBL_Stage2Points = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Stage_2_Points <> lstLastSentPointsValues(iSafeDecimal).PTS_Stage_2_Points Then
                                bSendThis_PTS_stage_2_points = True
                            Else
                                bSendThis_PTS_stage_2_points = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_stage_2_points = True
                        End If


                        If bSendThis_PTS_stage_2_points = True Then

                            Dim ssPoints_stage_2_points As String = ""

                            ssPoints_stage_2_points = "/SMM/PTS" & iPts_PointValue.ToString & ".stage_2_points|" & Values(iSafeDecimal).PTS_Stage_2_Points.Trim & Chr(0)
                            ss = ss & ssPoints_stage_2_points

                        End If

                    End If


                    '========================================================================
                    'stage_3_points()
                    Dim bSendThis_PTS_stage_3_points As Boolean = False

                    ' Same arrangement for stage 3 points, sent under stage_3_points.
                    If _Settings.DriverPoints_VBL_Stage3Points = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Stage_3_Points <> lstLastSentPointsValues(iSafeDecimal).PTS_Stage_3_Points Then
                                bSendThis_PTS_stage_3_points = True
                            Else
                                bSendThis_PTS_stage_3_points = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_stage_3_points = True
                        End If


                        If bSendThis_PTS_stage_3_points = True Then

                            Dim ssPoints_stage_3_points As String = ""

                            ssPoints_stage_3_points = "/SMM/PTS" & iPts_PointValue.ToString & ".stage_3_points|" & Values(iSafeDecimal).PTS_Stage_3_Points.Trim & Chr(0)
                            ss = ss & ssPoints_stage_3_points

                        End If

                    End If


                    '========================================================================
                    'PointsEarnedThisRace()
                    Dim bSendThis_PTS_PointsEarnedThisRace As Boolean = False

                    ' Points earned in the current race are controlled by
                    ' DriverPoints_VBL_PointsEarnedThisRace. The key below is the longer
                    ' points_earned_this_race.
                    If _Settings.DriverPoints_VBL_PointsEarnedThisRace = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_PointsEarnedThisRace <> lstLastSentPointsValues(iSafeDecimal).PTS_PointsEarnedThisRace Then
                                bSendThis_PTS_PointsEarnedThisRace = True
                            Else
                                bSendThis_PTS_PointsEarnedThisRace = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_PointsEarnedThisRace = True
                        End If


                        If bSendThis_PTS_PointsEarnedThisRace = True Then

                            Dim ssPoints_PointsEarnedThisRace As String = ""

                            ssPoints_PointsEarnedThisRace = "/SMM/PTS" & iPts_PointValue.ToString & ".points_earned_this_race|" & Values(iSafeDecimal).PTS_PointsEarnedThisRace.Trim & Chr(0)
                            ss = ss & ssPoints_PointsEarnedThisRace

                        End If

                    End If

                    '========================================================================
                    'TOP_5s()
                    Dim bSendThis_PTS_TOP_5 As Boolean = False

                    ' The setting and property are named Top5s, but the key sent is top_5 without
                    ' the trailing s.
                    If _Settings.DriverPoints_VBL_Top5s = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Top5s <> lstLastSentPointsValues(iSafeDecimal).PTS_Top5s Then
                                bSendThis_PTS_TOP_5 = True
                            Else
                                bSendThis_PTS_TOP_5 = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_TOP_5 = True
                        End If


                        If bSendThis_PTS_TOP_5 = True Then

                            Dim ssPoints_Top5s As String = ""

                            ssPoints_Top5s = "/SMM/PTS" & iPts_PointValue.ToString & ".top_5|" & Values(iSafeDecimal).PTS_Top5s.Trim & Chr(0)
                            ss = ss & ssPoints_Top5s

                        End If

                    End If


                    '========================================================================
                    'TOP_10s()
                    Dim bSendThis_PTS_TOP_10 As Boolean = False

                    ' Likewise Top10s goes out under top_10. These top-finish counts are the last
                    ' fields appended to ss, so they always come at its end.
                    If _Settings.DriverPoints_VBL_Top10s = True Then

                        If lstLastSentPointsValues.Count > iSafeDecimal Then

                            If Values(iSafeDecimal).PTS_Top10s <> lstLastSentPointsValues(iSafeDecimal).PTS_Top10s Then
                                bSendThis_PTS_TOP_10 = True
                            Else
                                bSendThis_PTS_TOP_10 = False
                            End If

                        Else
                            'There is NO value to test this first object against...
                            'Just Send the over-the-air command.
                            bSendThis_PTS_TOP_10 = True
                        End If


                        If bSendThis_PTS_TOP_10 = True Then

                            Dim ssPoints_Top10s As String = ""

                            ssPoints_Top10s = "/SMM/PTS" & iPts_PointValue.ToString & ".top_10|" & Values(iSafeDecimal).PTS_Top10s.Trim & Chr(0)
                            ss = ss & ssPoints_Top10s

                        End If

                    End If


                    ' Declared here but not read anywhere in the shown code.
                    Dim bTransmitValue As Boolean = False

                    ' When no enabled field changed for this leader, ss is still empty and nothing
                    ' is queued. A repeated call with identical data therefore adds no entries at
                    ' all.
                    If ss <> "" Then

                        'Group together these commands all as the "last command list" in order to transmit ...

                        lstVizCommands.Add(ss)
                        ' The same string goes to the log list. This gives one log entry per
                        ' queued command string, in the same order as lstVizCommands.
                        lstVizCommandsToLog.Add(ss)

                    End If

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Lets the operator replace live polling with a saved JSON file. The file text reaches
    ''' ProcessPointsJSON only after confirmation, a chosen file, and a successful, non-empty read.
    ''' </summary>
    Private Sub LoadDriverPointsJSONFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoadDriverPointsJSONFileToolStripMenuItem.Click

        Dim iResponse As MsgBoxResult

        ' Confirmation comes first, so answering No leaves the polling timer running and no dialog
        ' is opened.
        iResponse = MsgBox("NOTE: Loading a JSON archive will stop API polling.  CONTINUE?", MsgBoxStyle.YesNo, "Confirm")

        ' With a YesNo message box, any answer other than No continues.
        If iResponse = vbNo Then
            'Get out!
            Exit Sub
        End If

        'Show the File                
        Dim OFDialog As New OpenFileDialog
        Dim DResult As DialogResult

        OFDialog.Title = "Open Sample JSON"
        ' Only files ending in .json are listed by default.
        OFDialog.Filter = "JSON Samples|*.json"
        ' With RestoreDirectory off, the dialog does not put the process's current directory back
        ' after it closes. Relative paths used elsewhere may then resolve against the folder the
        ' operator browsed to.
        OFDialog.RestoreDirectory = False

        ' Showing the dialog with Me as owner keeps it modal to this form.
        DResult = OFDialog.ShowDialog(Me)

        ' An open-file dialog normally returns OK; Yes is also accepted, and anything else (such
        ' as Cancel) ends the handler without stopping polling.
        If DResult = DialogResult.OK Or DResult = DialogResult.Yes Then

            Dim sFileName As String

            sFileName = OFDialog.FileName

            ' Guards against an OK result with no file name; polling is still running at this
            ' point.
            If sFileName = "" Then
                'Get out!!
                Exit Sub
            End If

            'Take the file...

            'Stop the API polling...

            tmrReadDriverPoints.Stop()
            ' Polling is stopped before the read is attempted. It therefore stays off even if the
            ' read below fails or the file is empty, and the handler never restarts it.
            tmrReadDriverPoints.Enabled = False

            'Read the file

            Dim FileReader As StreamReader
            ' Starts empty so the check after the Try block can tell whether any text was read.
            Dim sFileData As String = ""
            Dim bError As Boolean = False

            Try

                ' StreamReader with only a path reads using UTF-8 by default and switches encoding
                ' if the file starts with a byte order mark.
                FileReader = New StreamReader(sFileName)

                ' The whole file is read into one string, because ProcessPointsJSON takes the
                ' complete JSON text.
                sFileData = FileReader.ReadToEnd()
                FileReader.Close()

            Catch ex As Exception
                ' Any failure to open or read, such as a missing or locked file, is logged and
                ' nothing is processed.
                LOG("Error reading " & sFileName & " : " & ex.Message, True)
                ' Clearing the text as well as setting the flag makes both conditions below reject
                ' a partial read.
                bError = True
                sFileData = ""
            End Try

            ' Processing needs no error and some text. An empty file is silently ignored, with no
            ' log entry, and the timer stays stopped.
            If bError = False And sFileData <> "" Then
                'Process the file
                ProcessPointsJSON(sFileData)
            End If

        End If

    End Sub


    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown


    End Sub


    ''' <summary>
    ''' Connection states for the TCP links; the underscore-prefixed members are used as-is by the
    ''' delegate types below.
    ''' </summary>
    Public Enum TCPConnectionState
        _Disconnected
        _Connecting
        _Connected
        _Error
    End Enum
    ''' <summary>
    ''' Delegate type for handlers that take a received byte array.
    ''' </summary>
    Public Delegate Sub _RMonitorByteArray_Delegate(ByVal b() As Byte)
    ''' <summary>
    ''' Same signature as the delegate above, kept as a separate type for the telemetry byte stream.
    ''' </summary>
    Public Delegate Sub _TelemByteArray_Delegate(ByVal b() As Byte)
    ''' <summary>
    ''' Delegate type that passes a TCPConnectionState value.
    ''' </summary>
    Public Delegate Sub _tcpRMonitorConnection_Delegate(ByVal cState As TCPConnectionState)
    ''' <summary>
    ''' Same shape as the delegate above, declared separately for the telemetry connection.
    ''' </summary>
    Public Delegate Sub _tcpTelemetryConnection_Delegate(ByVal cState As TCPConnectionState)
    ''' <summary>
    ''' Unlike the two delegates above, this one carries the Vizrt library's StatusChangedEventArgs
    ''' instead of TCPConnectionState.
    ''' </summary>
    Public Delegate Sub _tcpVizRTConnection_Delegate(ByVal cState As Vizrt.VizCommunication.StatusChangedEventArgs)

End Class
