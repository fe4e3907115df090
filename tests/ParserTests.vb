''' <summary>
''' Checks parser and record behaviour that needs no form: how the IndyCar parser frames bytes and
''' raises its heartbeat event, and whether Clone on the driver and points records keeps every text
''' value.
''' </summary>
Public Class ParserTests

    <Fact>
    Public Sub IndyCarDropsShortFrameAndRaisesHeartbeatOnceWithItsLastField()
        Dim oParser As New clsIndyCar
        Dim lstBeats As New List(Of String)
        AddHandler oParser.F_TrackHeartbeat, Sub(sLaps, sTimeToGo, sTimeOfDay, sRaceTime, sFlag) lstBeats.Add(sFlag & " " & sRaceTime & " " & sLaps & " " & sTimeToGo)

        ' a frame of two fields, then a heartbeat (flag, time of day, race time 60 s, 31 laps,
        ' 120 s to go in hex) ended by two CRs
        For Each b As Byte In Text.Encoding.ASCII.GetBytes("$H?1" & vbCr & "$H?1?0?0?G?0?EA60?1F?1D4C0" & vbCr & vbCr)
            oParser.PassByte(b)
        Next

        ' One heartbeat only: the two-field frame raises nothing and the second CR adds none;
        ' times come out as hh:mm:ss and the flag as a word.
        Assert.Equal({"Green 00:01:00 31 00:02:00"}, lstBeats)
    End Sub

    <Fact>
    Public Sub CloneCopiesEveryTextValue()
        For Each oRecord As Object In {New clsDriver, New clsDriverPoints}
            Dim oProps As Reflection.PropertyInfo() = oRecord.GetType.GetProperties.Where(Function(p) p.PropertyType Is GetType(String)).ToArray
            For Each oProp As Reflection.PropertyInfo In oProps
                ' Each string property gets its own name as value, so a copy that drops or swaps a
                ' property fails the comparison below.
                oProp.SetValue(oRecord, oProp.Name, Nothing)
            Next

            Dim oCopy As Object = CType(oRecord, ICloneable).Clone

            Assert.Equal(oProps.Select(Function(p) p.Name), oProps.Select(Function(p) CStr(p.GetValue(oCopy, Nothing))))
        Next
    End Sub

End Class
