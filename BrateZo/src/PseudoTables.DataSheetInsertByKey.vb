' Builds and runs one call to the INS_MMDATA stored procedure from a Hashtable of column values,
' as one part of the partial PseudoTables class. The single method creates a DataRequest bound to
' the class's _Provider field. It turns each recognised key into a parameter of the same name;
' NODENO is the one key sent under a different name. Most parameters are tagged with a DataRequest
' datatype. The finished request goes to _Helper.ExecuteNonQuery, and that integer is returned.
' The method keeps no state between calls and only reads the Hashtable it is given.
Imports PrivaNor

Partial Public Class PseudoTables
    Implements IDisposable


#Region "insert_datasheet_into_mmdata"

    ''' <summary>
    ''' HashValues must not be Nothing, since Contains is called on it directly with no guard. Only
    ''' keys from the fixed list below are read, and any other key is ignored without error. An
    ''' empty table still runs the procedure, with no parameters at all. A Hashtable built with the
    ''' default comparer matches string keys case-sensitively, so a key of "name" would not match
    ''' "NAME" and would be skipped silently rather than rejected.
    ''' </summary>
    Public Function INSERT_DATASHEET_INTO_MMDATA(ByVal HashValues As Hashtable) As Integer
        'Returns the number of records updated
        Dim command As DataRequest

        ' A fresh request is built on every call and bound to the class's _Provider field, so
        ' parameters added for one insert never carry over into the next.
        command = New DataRequest(_Provider)
        ' The parameter names added below are passed through exactly as written here. Renaming one
        ' therefore changes which procedure parameter that value is sent as.
        command.RequestCommand = "INS_MMDATA"
        ' CommandType.StoredProcedure, from System.Data, marks RequestCommand as the name of a
        ' procedure rather than SQL text.
        command.RequestCommandType = CommandType.StoredProcedure

        '''''Add the parameters according to DS_ID HASH
        If HashValues.Contains("TABLENO") Then command.AddParameter("TABLENO", HashValues.Item("TABLENO"))
        ' Each line follows one pattern. A missing key adds no parameter at all, but a key that is
        ' present with a Nothing value still passes Contains and adds a parameter holding Nothing.
        ' For example, a table holding only TABLENO=3 and NAME="x" sends exactly two parameters,
        ' TABLENO then NAME. The checks run in fixed source order, so parameters are added in the
        ' same order on every call, whatever order the Hashtable would enumerate its keys in.
        If HashValues.Contains("TIMEPERIOD") Then command.AddParameter("TIMEPERIOD", HashValues.Item("TIMEPERIOD"), DataRequest.datatype.MMString)
        ' From here through STATUS5, the text fields are tagged MMString. The stored object is
        ' handed to AddParameter as it is, with no conversion, trimming or length check in this
        ' method.
        If HashValues.Contains("ID") Then command.AddParameter("ID", HashValues.Item("ID"), DataRequest.datatype.MMString)
        If HashValues.Contains("NAME") Then command.AddParameter("NAME", HashValues.Item("NAME"), DataRequest.datatype.MMString)
        If HashValues.Contains("ADDRESS1") Then command.AddParameter("ADDRESS1", HashValues.Item("ADDRESS1"), DataRequest.datatype.MMString)
        If HashValues.Contains("ADDRESS2") Then command.AddParameter("ADDRESS2", HashValues.Item("ADDRESS2"), DataRequest.datatype.MMString)
        If HashValues.Contains("ADDRESS3") Then command.AddParameter("ADDRESS3", HashValues.Item("ADDRESS3"), DataRequest.datatype.MMString)
        If HashValues.Contains("ADDRESS4") Then command.AddParameter("ADDRESS4", HashValues.Item("ADDRESS4"), DataRequest.datatype.MMString)
        If HashValues.Contains("ADDRESS5") Then command.AddParameter("ADDRESS5", HashValues.Item("ADDRESS5"), DataRequest.datatype.MMString)
        If HashValues.Contains("COUNTRY1") Then command.AddParameter("COUNTRY1", HashValues.Item("COUNTRY1"), DataRequest.datatype.MMString)
        If HashValues.Contains("COUNTRY2") Then command.AddParameter("COUNTRY2", HashValues.Item("COUNTRY2"), DataRequest.datatype.MMString)
        If HashValues.Contains("COUNTRY3") Then command.AddParameter("COUNTRY3", HashValues.Item("COUNTRY3"), DataRequest.datatype.MMString)
        If HashValues.Contains("URL1") Then command.AddParameter("URL1", HashValues.Item("URL1"), DataRequest.datatype.MMString)
        If HashValues.Contains("URL2") Then command.AddParameter("URL2", HashValues.Item("URL2"), DataRequest.datatype.MMString)
        If HashValues.Contains("URL3") Then command.AddParameter("URL3", HashValues.Item("URL3"), DataRequest.datatype.MMString)
        If HashValues.Contains("URL4") Then command.AddParameter("URL4", HashValues.Item("URL4"), DataRequest.datatype.MMString)
        If HashValues.Contains("EMAIL1") Then command.AddParameter("EMAIL1", HashValues.Item("EMAIL1"), DataRequest.datatype.MMString)
        If HashValues.Contains("EMAIL2") Then command.AddParameter("EMAIL2", HashValues.Item("EMAIL2"), DataRequest.datatype.MMString)
        If HashValues.Contains("EMAIL3") Then command.AddParameter("EMAIL3", HashValues.Item("EMAIL3"), DataRequest.datatype.MMString)
        If HashValues.Contains("EMAIL4") Then command.AddParameter("EMAIL4", HashValues.Item("EMAIL4"), DataRequest.datatype.MMString)
        If HashValues.Contains("FAX1") Then command.AddParameter("FAX1", HashValues.Item("FAX1"), DataRequest.datatype.MMString)
        If HashValues.Contains("FAX2") Then command.AddParameter("FAX2", HashValues.Item("FAX2"), DataRequest.datatype.MMString)
        If HashValues.Contains("PHONE1") Then command.AddParameter("PHONE1", HashValues.Item("PHONE1"), DataRequest.datatype.MMString)
        If HashValues.Contains("PHONE2") Then command.AddParameter("PHONE2", HashValues.Item("PHONE2"), DataRequest.datatype.MMString)
        If HashValues.Contains("PHONE3") Then command.AddParameter("PHONE3", HashValues.Item("PHONE3"), DataRequest.datatype.MMString)
        If HashValues.Contains("PHONE4") Then command.AddParameter("PHONE4", HashValues.Item("PHONE4"), DataRequest.datatype.MMString)
        If HashValues.Contains("PHONE5") Then command.AddParameter("PHONE5", HashValues.Item("PHONE5"), DataRequest.datatype.MMString)
        If HashValues.Contains("MOBILE1") Then command.AddParameter("MOBILE1", HashValues.Item("MOBILE1"), DataRequest.datatype.MMString)
        If HashValues.Contains("MOBILE2") Then command.AddParameter("MOBILE2", HashValues.Item("MOBILE2"), DataRequest.datatype.MMString)
        If HashValues.Contains("VERSION1") Then command.AddParameter("VERSION1", HashValues.Item("VERSION1"), DataRequest.datatype.MMString)
        If HashValues.Contains("VERSION2") Then command.AddParameter("VERSION2", HashValues.Item("VERSION2"), DataRequest.datatype.MMString)
        If HashValues.Contains("VERSION3") Then command.AddParameter("VERSION3", HashValues.Item("VERSION3"), DataRequest.datatype.MMString)
        If HashValues.Contains("VERSION4") Then command.AddParameter("VERSION4", HashValues.Item("VERSION4"), DataRequest.datatype.MMString)
        If HashValues.Contains("VERSION5") Then command.AddParameter("VERSION5", HashValues.Item("VERSION5"), DataRequest.datatype.MMString)
        If HashValues.Contains("STATUS1") Then command.AddParameter("STATUS1", HashValues.Item("STATUS1"), DataRequest.datatype.MMString)
        If HashValues.Contains("STATUS2") Then command.AddParameter("STATUS2", HashValues.Item("STATUS2"), DataRequest.datatype.MMString)
        If HashValues.Contains("STATUS3") Then command.AddParameter("STATUS3", HashValues.Item("STATUS3"), DataRequest.datatype.MMString)
        If HashValues.Contains("STATUS4") Then command.AddParameter("STATUS4", HashValues.Item("STATUS4"), DataRequest.datatype.MMString)
        If HashValues.Contains("STATUS5") Then command.AddParameter("STATUS5", HashValues.Item("STATUS5"), DataRequest.datatype.MMString)
        ' The NOTES fields use MMText instead of MMString; they are the only keys in this method
        ' given that type.
        If HashValues.Contains("NOTES1") Then command.AddParameter("NOTES1", HashValues.Item("NOTES1"), DataRequest.datatype.MMText)
        If HashValues.Contains("NOTES2") Then command.AddParameter("NOTES2", HashValues.Item("NOTES2"), DataRequest.datatype.MMText)
        If HashValues.Contains("NOTES3") Then command.AddParameter("NOTES3", HashValues.Item("NOTES3"), DataRequest.datatype.MMText)
        If HashValues.Contains("NOTES4") Then command.AddParameter("NOTES4", HashValues.Item("NOTES4"), DataRequest.datatype.MMText)
        If HashValues.Contains("NOTES5") Then command.AddParameter("NOTES5", HashValues.Item("NOTES5"), DataRequest.datatype.MMText)
        ' VALUE1 to VALUE20, like TABLENO above, use the two-argument AddParameter overload with
        ' no datatype. The parameter type is left to whatever that overload does with the value
        ' object it receives.
        If HashValues.Contains("VALUE1") Then command.AddParameter("VALUE1", HashValues.Item("VALUE1"))
        If HashValues.Contains("VALUE2") Then command.AddParameter("VALUE2", HashValues.Item("VALUE2"))
        If HashValues.Contains("VALUE3") Then command.AddParameter("VALUE3", HashValues.Item("VALUE3"))
        If HashValues.Contains("VALUE4") Then command.AddParameter("VALUE4", HashValues.Item("VALUE4"))
        If HashValues.Contains("VALUE5") Then command.AddParameter("VALUE5", HashValues.Item("VALUE5"))
        If HashValues.Contains("VALUE6") Then command.AddParameter("VALUE6", HashValues.Item("VALUE6"))
        If HashValues.Contains("VALUE7") Then command.AddParameter("VALUE7", HashValues.Item("VALUE7"))
        If HashValues.Contains("VALUE8") Then command.AddParameter("VALUE8", HashValues.Item("VALUE8"))
        If HashValues.Contains("VALUE9") Then command.AddParameter("VALUE9", HashValues.Item("VALUE9"))
        If HashValues.Contains("VALUE10") Then command.AddParameter("VALUE10", HashValues.Item("VALUE10"))
        If HashValues.Contains("VALUE11") Then command.AddParameter("VALUE11", HashValues.Item("VALUE11"))
        If HashValues.Contains("VALUE12") Then command.AddParameter("VALUE12", HashValues.Item("VALUE12"))
        If HashValues.Contains("VALUE13") Then command.AddParameter("VALUE13", HashValues.Item("VALUE13"))
        If HashValues.Contains("VALUE14") Then command.AddParameter("VALUE14", HashValues.Item("VALUE14"))
        If HashValues.Contains("VALUE15") Then command.AddParameter("VALUE15", HashValues.Item("VALUE15"))
        If HashValues.Contains("VALUE16") Then command.AddParameter("VALUE16", HashValues.Item("VALUE16"))
        If HashValues.Contains("VALUE17") Then command.AddParameter("VALUE17", HashValues.Item("VALUE17"))
        If HashValues.Contains("VALUE18") Then command.AddParameter("VALUE18", HashValues.Item("VALUE18"))
        If HashValues.Contains("VALUE19") Then command.AddParameter("VALUE19", HashValues.Item("VALUE19"))
        If HashValues.Contains("VALUE20") Then command.AddParameter("VALUE20", HashValues.Item("VALUE20"))
        ' USER_ID1 to USER_ID10 also go through the untyped overload, unlike ASSIGNED_USER_ID
        ' further down, which is explicitly tagged MMString.
        If HashValues.Contains("USER_ID1") Then command.AddParameter("USER_ID1", HashValues.Item("USER_ID1"))
        If HashValues.Contains("USER_ID2") Then command.AddParameter("USER_ID2", HashValues.Item("USER_ID2"))
        If HashValues.Contains("USER_ID3") Then command.AddParameter("USER_ID3", HashValues.Item("USER_ID3"))
        If HashValues.Contains("USER_ID4") Then command.AddParameter("USER_ID4", HashValues.Item("USER_ID4"))
        If HashValues.Contains("USER_ID5") Then command.AddParameter("USER_ID5", HashValues.Item("USER_ID5"))
        If HashValues.Contains("USER_ID6") Then command.AddParameter("USER_ID6", HashValues.Item("USER_ID6"))
        If HashValues.Contains("USER_ID7") Then command.AddParameter("USER_ID7", HashValues.Item("USER_ID7"))
        If HashValues.Contains("USER_ID8") Then command.AddParameter("USER_ID8", HashValues.Item("USER_ID8"))
        If HashValues.Contains("USER_ID9") Then command.AddParameter("USER_ID9", HashValues.Item("USER_ID9"))
        If HashValues.Contains("USER_ID10") Then command.AddParameter("USER_ID10", HashValues.Item("USER_ID10"))
        ' REF1 to REF5 are untyped as well, so a caller may store any object type under these keys
        ' without this method objecting.
        If HashValues.Contains("REF1") Then command.AddParameter("REF1", HashValues.Item("REF1"))
        If HashValues.Contains("REF2") Then command.AddParameter("REF2", HashValues.Item("REF2"))
        If HashValues.Contains("REF3") Then command.AddParameter("REF3", HashValues.Item("REF3"))
        If HashValues.Contains("REF4") Then command.AddParameter("REF4", HashValues.Item("REF4"))
        If HashValues.Contains("REF5") Then command.AddParameter("REF5", HashValues.Item("REF5"))
        ' DATE1 to DATE10 are sent as MMString. Whatever object the caller stores is handed over
        ' without being parsed or formatted as a date here, so the caller decides the text form
        ' the procedure receives.
        If HashValues.Contains("DATE1") Then command.AddParameter("DATE1", HashValues.Item("DATE1"), DataRequest.datatype.MMString)
        If HashValues.Contains("DATE2") Then command.AddParameter("DATE2", HashValues.Item("DATE2"), DataRequest.datatype.MMString)
        If HashValues.Contains("DATE3") Then command.AddParameter("DATE3", HashValues.Item("DATE3"), DataRequest.datatype.MMString)
        If HashValues.Contains("DATE4") Then command.AddParameter("DATE4", HashValues.Item("DATE4"), DataRequest.datatype.MMString)
        If HashValues.Contains("DATE5") Then command.AddParameter("DATE5", HashValues.Item("DATE5"), DataRequest.datatype.MMString)
        If HashValues.Contains("DATE6") Then command.AddParameter("DATE6", HashValues.Item("DATE6"), DataRequest.datatype.MMString)
        If HashValues.Contains("DATE7") Then command.AddParameter("DATE7", HashValues.Item("DATE7"), DataRequest.datatype.MMString)
        If HashValues.Contains("DATE8") Then command.AddParameter("DATE8", HashValues.Item("DATE8"), DataRequest.datatype.MMString)
        If HashValues.Contains("DATE9") Then command.AddParameter("DATE9", HashValues.Item("DATE9"), DataRequest.datatype.MMString)
        If HashValues.Contains("DATE10") Then command.AddParameter("DATE10", HashValues.Item("DATE10"), DataRequest.datatype.MMString)
        ' TIME1 to TIME5 get the same MMString handling as the dates, with no parsing in this
        ' method.
        If HashValues.Contains("TIME1") Then command.AddParameter("TIME1", HashValues.Item("TIME1"), DataRequest.datatype.MMString)
        If HashValues.Contains("TIME2") Then command.AddParameter("TIME2", HashValues.Item("TIME2"), DataRequest.datatype.MMString)
        If HashValues.Contains("TIME3") Then command.AddParameter("TIME3", HashValues.Item("TIME3"), DataRequest.datatype.MMString)
        If HashValues.Contains("TIME4") Then command.AddParameter("TIME4", HashValues.Item("TIME4"), DataRequest.datatype.MMString)
        If HashValues.Contains("TIME5") Then command.AddParameter("TIME5", HashValues.Item("TIME5"), DataRequest.datatype.MMString)
        ' This is the one renamed mapping: the caller's key is NODENO, but the procedure parameter
        ' is NODE_NO. A caller that stores the value under a NODE_NO key would have it ignored,
        ' because that key is never checked.
        If HashValues.Contains("NODENO") Then command.AddParameter("NODE_NO", HashValues.Item("NODENO"))
        ' FLAGS1 to FLAGS10 are tagged MMLong. Apart from these, only DONE_MARKER below gets that
        ' type.
        If HashValues.Contains("FLAGS1") Then command.AddParameter("FLAGS1", HashValues.Item("FLAGS1"), DataRequest.datatype.MMLong)
        If HashValues.Contains("FLAGS2") Then command.AddParameter("FLAGS2", HashValues.Item("FLAGS2"), DataRequest.datatype.MMLong)
        If HashValues.Contains("FLAGS3") Then command.AddParameter("FLAGS3", HashValues.Item("FLAGS3"), DataRequest.datatype.MMLong)
        If HashValues.Contains("FLAGS4") Then command.AddParameter("FLAGS4", HashValues.Item("FLAGS4"), DataRequest.datatype.MMLong)
        If HashValues.Contains("FLAGS5") Then command.AddParameter("FLAGS5", HashValues.Item("FLAGS5"), DataRequest.datatype.MMLong)
        If HashValues.Contains("FLAGS6") Then command.AddParameter("FLAGS6", HashValues.Item("FLAGS6"), DataRequest.datatype.MMLong)
        If HashValues.Contains("FLAGS7") Then command.AddParameter("FLAGS7", HashValues.Item("FLAGS7"), DataRequest.datatype.MMLong)
        If HashValues.Contains("FLAGS8") Then command.AddParameter("FLAGS8", HashValues.Item("FLAGS8"), DataRequest.datatype.MMLong)
        If HashValues.Contains("FLAGS9") Then command.AddParameter("FLAGS9", HashValues.Item("FLAGS9"), DataRequest.datatype.MMLong)
        If HashValues.Contains("FLAGS10") Then command.AddParameter("FLAGS10", HashValues.Item("FLAGS10"), DataRequest.datatype.MMLong)
        ' LINE_NO uses the untyped overload, unlike the string-tagged fields around it.
        If HashValues.Contains("LINE_NO") Then command.AddParameter("LINE_NO", HashValues.Item("LINE_NO"))
        ' VISIT_FREQ_DAYS, ASSIGNED_USER_ID and NEXT_VISIT_DATE are all tagged MMString, whatever
        ' kind of object the caller supplies for them.
        If HashValues.Contains("VISIT_FREQ_DAYS") Then command.AddParameter("VISIT_FREQ_DAYS", HashValues.Item("VISIT_FREQ_DAYS"), DataRequest.datatype.MMString)
        If HashValues.Contains("ASSIGNED_USER_ID") Then command.AddParameter("ASSIGNED_USER_ID", HashValues.Item("ASSIGNED_USER_ID"), DataRequest.datatype.MMString)
        If HashValues.Contains("NEXT_VISIT_DATE") Then command.AddParameter("NEXT_VISIT_DATE", HashValues.Item("NEXT_VISIT_DATE"), DataRequest.datatype.MMString)
        ' DONE_MARKER is the only field outside FLAGS1 to FLAGS10 that is tagged MMLong.
        If HashValues.Contains("DONE_MARKER") Then command.AddParameter("DONE_MARKER", HashValues.Item("DONE_MARKER"), DataRequest.datatype.MMLong)
        If HashValues.Contains("SCHEDULED_START") Then command.AddParameter("SCHEDULED_START", HashValues.Item("SCHEDULED_START"), DataRequest.datatype.MMString)
        ' SCHEDULED_FINISH is the last parameter added, and like SCHEDULED_START it is MMString.
        ' No check here compares the two, so any pair of values is sent exactly as given.
        If HashValues.Contains("SCHEDULED_FINISH") Then command.AddParameter("SCHEDULED_FINISH", HashValues.Item("SCHEDULED_FINISH"), DataRequest.datatype.MMString)

        ' The integer from _Helper.ExecuteNonQuery is returned unchanged. There is no Try block
        ' here, so any exception raised while executing the request reaches the caller directly.
        Return _Helper.ExecuteNonQuery(command)

    End Function

#End Region

End Class
