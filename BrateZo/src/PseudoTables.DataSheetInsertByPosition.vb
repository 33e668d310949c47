' Builds one call to the INS_MMDATA stored procedure from a positional ArrayList and runs it.
' INSERT_DATASHEET_INTO_MMDATA creates a DataRequest over the class's shared _Provider and
' attaches 111 named parameters in a fixed order. Each parameter takes the list slot of the same
' rank, from index 0 through 110. The finished request then goes to the shared _Helper for
' execution. The list is the only input, so its element order is the contract between callers and
' this method: each slot's meaning comes from where it sits, not from any key.
Imports PrivaNor

Partial Public Class PseudoTables
    Implements IDisposable

    ''' <summary>
    ''' Reads arr but never reassigns or changes it, so ByRef has no effect on the caller here. arr
    ''' needs at least 111 elements. With fewer, the first arr.Item call past the end throws
    ''' ArgumentOutOfRangeException before anything is executed, and elements past index 110 are
    ''' ignored.
    ''' </summary>
    Public Function INSERT_DATASHEET_INTO_MMDATA(ByRef arr As System.Collections.ArrayList) As Integer
        ' A new request is made on each call and nothing is kept between inserts here, so calls
        ' share only _Provider and _Helper.
        Dim rq As New DataRequest(_Provider)

        ' With CommandType.StoredProcedure on the next line, this text is a procedure name rather
        ' than SQL, and each parameter added below is passed to that procedure.
        rq.RequestCommand = "INS_MMDATA"
        rq.RequestCommandType = CommandType.StoredProcedure
        ' Values go in as the raw Objects stored in the list, with no conversion or null check in
        ' this method; the datatype argument declares each parameter's type. Slot 0, the table
        ' number, is declared int.
        rq.AddParameter("tableno", arr.Item(0), DataRequest.datatype.int)
        rq.AddParameter("TIMEPERIOD", arr.Item(1), DataRequest.datatype.varchar)
        rq.AddParameter("ID", arr.Item(2), DataRequest.datatype.varchar)
        rq.AddParameter("NAME", arr.Item(3), DataRequest.datatype.varchar)

        ' Grouped fields take consecutive slots, so a group's base plus its suffix gives the slot:
        ' ADDRESSn is at 3 + n, so ADDRESS5 reads index 8.
        rq.AddParameter("ADDRESS1", arr.Item(4), DataRequest.datatype.varchar)
        rq.AddParameter("ADDRESS2", arr.Item(5), DataRequest.datatype.varchar)
        rq.AddParameter("ADDRESS3", arr.Item(6), DataRequest.datatype.varchar)
        rq.AddParameter("ADDRESS4", arr.Item(7), DataRequest.datatype.varchar)
        rq.AddParameter("ADDRESS5", arr.Item(8), DataRequest.datatype.varchar)

        rq.AddParameter("COUNTRY1", arr.Item(9), DataRequest.datatype.varchar)
        rq.AddParameter("COUNTRY2", arr.Item(10), DataRequest.datatype.varchar)
        rq.AddParameter("COUNTRY3", arr.Item(11), DataRequest.datatype.varchar)

        rq.AddParameter("URL1", arr.Item(12), DataRequest.datatype.varchar)
        rq.AddParameter("URL2", arr.Item(13), DataRequest.datatype.varchar)
        rq.AddParameter("URL3", arr.Item(14), DataRequest.datatype.varchar)
        rq.AddParameter("URL4", arr.Item(15), DataRequest.datatype.varchar)

        rq.AddParameter("EMAIL1", arr.Item(16), DataRequest.datatype.varchar)
        rq.AddParameter("EMAIL2", arr.Item(17), DataRequest.datatype.varchar)
        rq.AddParameter("EMAIL3", arr.Item(18), DataRequest.datatype.varchar)
        rq.AddParameter("EMAIL4", arr.Item(19), DataRequest.datatype.varchar)

        rq.AddParameter("FAX1", arr.Item(20), DataRequest.datatype.varchar)
        rq.AddParameter("FAX2", arr.Item(21), DataRequest.datatype.varchar)

        rq.AddParameter("PHONE1", arr.Item(22), DataRequest.datatype.varchar)
        rq.AddParameter("PHONE2", arr.Item(23), DataRequest.datatype.varchar)
        rq.AddParameter("PHONE3", arr.Item(24), DataRequest.datatype.varchar)
        rq.AddParameter("PHONE4", arr.Item(25), DataRequest.datatype.varchar)

        rq.AddParameter("MOBILE1", arr.Item(26), DataRequest.datatype.varchar)
        rq.AddParameter("MOBILE2", arr.Item(27), DataRequest.datatype.varchar)

        rq.AddParameter("VERSION1", arr.Item(28), DataRequest.datatype.varchar)
        rq.AddParameter("VERSION2", arr.Item(29), DataRequest.datatype.varchar)
        rq.AddParameter("VERSION3", arr.Item(30), DataRequest.datatype.varchar)
        rq.AddParameter("VERSION4", arr.Item(31), DataRequest.datatype.varchar)
        rq.AddParameter("VERSION5", arr.Item(32), DataRequest.datatype.varchar)


        rq.AddParameter("STATUS1", arr.Item(33), DataRequest.datatype.varchar)
        rq.AddParameter("STATUS2", arr.Item(34), DataRequest.datatype.varchar)
        rq.AddParameter("STATUS3", arr.Item(35), DataRequest.datatype.varchar)
        rq.AddParameter("STATUS4", arr.Item(36), DataRequest.datatype.varchar)
        rq.AddParameter("STATUS5", arr.Item(37), DataRequest.datatype.varchar)

        ' NOTESn uses slots 37 + n and is declared text, unlike the varchar groups before it.
        rq.AddParameter("NOTES1", arr.Item(38), DataRequest.datatype.text)
        rq.AddParameter("NOTES2", arr.Item(39), DataRequest.datatype.text)
        rq.AddParameter("NOTES3", arr.Item(40), DataRequest.datatype.text)
        rq.AddParameter("NOTES4", arr.Item(41), DataRequest.datatype.text)
        rq.AddParameter("NOTES5", arr.Item(42), DataRequest.datatype.text)

        ' VALUEn sits at 42 + n: VALUE1 reads index 43 and VALUE20 reads index 62.
        rq.AddParameter("VALUE1", arr.Item(43), DataRequest.datatype.int)
        rq.AddParameter("VALUE2", arr.Item(44), DataRequest.datatype.int)
        rq.AddParameter("VALUE3", arr.Item(45), DataRequest.datatype.int)
        rq.AddParameter("VALUE4", arr.Item(46), DataRequest.datatype.int)
        rq.AddParameter("VALUE5", arr.Item(47), DataRequest.datatype.int)
        rq.AddParameter("VALUE6", arr.Item(48), DataRequest.datatype.int)
        rq.AddParameter("VALUE7", arr.Item(49), DataRequest.datatype.int)
        rq.AddParameter("VALUE8", arr.Item(50), DataRequest.datatype.int)
        rq.AddParameter("VALUE9", arr.Item(51), DataRequest.datatype.int)
        rq.AddParameter("VALUE10", arr.Item(52), DataRequest.datatype.int)
        rq.AddParameter("VALUE11", arr.Item(53), DataRequest.datatype.int)
        rq.AddParameter("VALUE12", arr.Item(54), DataRequest.datatype.int)
        rq.AddParameter("VALUE13", arr.Item(55), DataRequest.datatype.int)
        rq.AddParameter("VALUE14", arr.Item(56), DataRequest.datatype.int)
        rq.AddParameter("VALUE15", arr.Item(57), DataRequest.datatype.int)
        rq.AddParameter("VALUE16", arr.Item(58), DataRequest.datatype.int)
        rq.AddParameter("VALUE17", arr.Item(59), DataRequest.datatype.int)
        rq.AddParameter("VALUE18", arr.Item(60), DataRequest.datatype.int)
        rq.AddParameter("VALUE19", arr.Item(61), DataRequest.datatype.int)
        rq.AddParameter("VALUE20", arr.Item(62), DataRequest.datatype.int)

        ' USER_IDn follows the VALUE block at 62 + n, so USER_ID10 is index 72. Adding or removing
        ' any slot above would shift this mapping and every later one.
        rq.AddParameter("USER_ID1", arr.Item(63), DataRequest.datatype.int)
        rq.AddParameter("USER_ID2", arr.Item(64), DataRequest.datatype.int)
        rq.AddParameter("USER_ID3", arr.Item(65), DataRequest.datatype.int)
        rq.AddParameter("USER_ID4", arr.Item(66), DataRequest.datatype.int)
        rq.AddParameter("USER_ID5", arr.Item(67), DataRequest.datatype.int)
        rq.AddParameter("USER_ID6", arr.Item(68), DataRequest.datatype.int)
        rq.AddParameter("USER_ID7", arr.Item(69), DataRequest.datatype.int)
        rq.AddParameter("USER_ID8", arr.Item(70), DataRequest.datatype.int)
        rq.AddParameter("USER_ID9", arr.Item(71), DataRequest.datatype.int)
        rq.AddParameter("USER_ID10", arr.Item(72), DataRequest.datatype.int)

        rq.AddParameter("REF1", arr.Item(73), DataRequest.datatype.int)
        rq.AddParameter("REF2", arr.Item(74), DataRequest.datatype.int)
        rq.AddParameter("REF3", arr.Item(75), DataRequest.datatype.int)
        rq.AddParameter("REF4", arr.Item(76), DataRequest.datatype.int)
        rq.AddParameter("REF5", arr.Item(77), DataRequest.datatype.int)

        ' DATEn sits at 77 + n and TIMEn at 87 + n, and both groups are declared datetime.
        rq.AddParameter("DATE1", arr.Item(78), DataRequest.datatype.datetime)
        rq.AddParameter("DATE2", arr.Item(79), DataRequest.datatype.datetime)
        rq.AddParameter("DATE3", arr.Item(80), DataRequest.datatype.datetime)
        rq.AddParameter("DATE4", arr.Item(81), DataRequest.datatype.datetime)
        rq.AddParameter("DATE5", arr.Item(82), DataRequest.datatype.datetime)
        rq.AddParameter("DATE6", arr.Item(83), DataRequest.datatype.datetime)
        rq.AddParameter("DATE7", arr.Item(84), DataRequest.datatype.datetime)
        rq.AddParameter("DATE8", arr.Item(85), DataRequest.datatype.datetime)
        rq.AddParameter("DATE9", arr.Item(86), DataRequest.datatype.datetime)
        rq.AddParameter("DATE10", arr.Item(87), DataRequest.datatype.datetime)

        rq.AddParameter("TIME1", arr.Item(88), DataRequest.datatype.datetime)
        rq.AddParameter("TIME2", arr.Item(89), DataRequest.datatype.datetime)
        rq.AddParameter("TIME3", arr.Item(90), DataRequest.datatype.datetime)
        rq.AddParameter("TIME4", arr.Item(91), DataRequest.datatype.datetime)
        rq.AddParameter("TIME5", arr.Item(92), DataRequest.datatype.datetime)

        ' Node_No is a single int at index 93, between the TIME and FLAGS blocks.
        rq.AddParameter("Node_No", arr.Item(93), DataRequest.datatype.int)

        ' FLAGSn occupies 93 + n, so FLAGS10 is index 103. These are the first parameters declared
        ' ntext.
        rq.AddParameter("FLAGS1", arr.Item(94), DataRequest.datatype.ntext)
        rq.AddParameter("FLAGS2", arr.Item(95), DataRequest.datatype.ntext)
        rq.AddParameter("FLAGS3", arr.Item(96), DataRequest.datatype.ntext)
        rq.AddParameter("FLAGS4", arr.Item(97), DataRequest.datatype.ntext)
        rq.AddParameter("FLAGS5", arr.Item(98), DataRequest.datatype.ntext)
        rq.AddParameter("FLAGS6", arr.Item(99), DataRequest.datatype.ntext)
        rq.AddParameter("FLAGS7", arr.Item(100), DataRequest.datatype.ntext)
        rq.AddParameter("FLAGS8", arr.Item(101), DataRequest.datatype.ntext)
        rq.AddParameter("FLAGS9", arr.Item(102), DataRequest.datatype.ntext)
        rq.AddParameter("FLAGS10", arr.Item(103), DataRequest.datatype.ntext)


        ' The last seven slots, 104 through 110, are single fields with mixed types.
        ' SCHEDULED_FINISH at index 110 is the highest index read, which sets the 111-element
        ' minimum.
        rq.AddParameter("LINE_NO", arr.Item(104), DataRequest.datatype.int)
        rq.AddParameter("ASSIGNED_USER_ID", arr.Item(105), DataRequest.datatype.varchar)
        rq.AddParameter("VISIT_FREQ_DAYS", arr.Item(106), DataRequest.datatype.int)
        rq.AddParameter("NEXT_VISIT_DATE", arr.Item(107), DataRequest.datatype.datetime)
        rq.AddParameter("DONE_MARKER", arr.Item(108), DataRequest.datatype.ntext)
        rq.AddParameter("SCHEDULED_START", arr.Item(109), DataRequest.datatype.datetime)
        rq.AddParameter("SCHEDULED_FINISH", arr.Item(110), DataRequest.datatype.datetime)

        ' Execution happens only after all 111 parameters are attached. The Integer returned comes
        ' straight from _Helper.ExecuteNonQuery, and there is no exception handling here, so any
        ' failure it raises reaches the caller.
        Return _Helper.ExecuteNonQuery(rq)

    End Function

End Class
