#Region "Imports"
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Math
Imports System.Web.mail

Imports MM_CommonFunctions.CommonFunctions
Imports PrivaNor
Imports PrivaNor.DataRequest
Imports MM_Mail.Mail
Imports System.Drawing

#End Region

Partial Public Class PseudoTables : Implements IDisposable

#Region "Module variables"

#End Region

#Region "Public methods"

    ''' <summary>
    ''' Builds one call to the UPD_MMDATA stored procedure from whatever keys HashValues holds. A
    ''' key that is absent adds no parameter. A key that is present but holds Nothing still adds
    ''' one, because Contains tests keys only. HashValues must not be Nothing, or the first Contains
    ''' throws. An empty table sends the call with no parameters.
    ''' </summary>
    Public Function UPDATE_DATASHEET_INTO_MMDATA(ByVal HashValues As Hashtable) As Integer
        ' A new request is built on every call, so parameters from an earlier update never carry
        ' over. _Provider is read afresh each time.
        Dim MyRequest As New DataRequest(_Provider)
        ' Parameters are added in this fixed order. OleDb binds stored-procedure parameters by
        ' position, not by name. When the provider is OleDb, a new field must go where the
        ' procedure expects it, and an omitted key moves every later value one slot earlier.
        MyRequest.RequestCommand = "UPD_MMDATA"
        ' With CommandType.StoredProcedure, the command text is taken as a procedure name, not as
        ' SQL text.
        MyRequest.RequestCommandType = CommandType.StoredProcedure
        ' Keys must match exactly as written unless the caller built the Hashtable with a
        ' case-insensitive comparer. Otherwise a key such as "tableno" is skipped without any
        ' error.
        If HashValues.Contains("TABLENO") Then
            ' No type is given, so the parameter type comes from the default of this AddParameter
            ' overload. The VALUE, USER_ID, REF and LINE_NO keys below follow the same rule.
            MyRequest.AddParameter("TABLENO", HashValues.Item("TABLENO"))
        End If
        'Search Fields
        If HashValues.Contains("TIMEPERIOD") Then
            ' TIMEPERIOD opens a run of keys that all pass an explicit varchar type, running
            ' through STATUS5. A number or a date stored under any of them still goes out marked
            ' as varchar, and any conversion that follows is left to DataRequest or the database.
            MyRequest.AddParameter("TIMEPERIOD", HashValues.Item("TIMEPERIOD"), DataRequest.datatype.varchar)
        End If

        ' With every key present, TABLENO, TIMEPERIOD, ID and NAME fill positions 1 to 4. If
        ' TIMEPERIOD is absent, ID becomes parameter 2 and NAME parameter 3.
        If HashValues.Contains("ID") Then
            MyRequest.AddParameter("ID", HashValues.Item("ID"), DataRequest.datatype.varchar)
        End If

        ' A key whose value is an empty String is still present, so NAME is sent as an empty
        ' string rather than skipped. Only removing the key from the Hashtable leaves the
        ' parameter out.
        If HashValues.Contains("NAME") Then
            MyRequest.AddParameter("NAME", HashValues.Item("NAME"), DataRequest.datatype.varchar)
        End If

        ' Each numbered group is written out key by key, not in a loop, so its upper bound is
        ' fixed here. ADDRESS stops at 5, and a key such as ADDRESS6 in the Hashtable is never
        ' read. A new numbered field needs its own If block, placed where the procedure expects
        ' it.
        If HashValues.Contains("ADDRESS1") Then
            MyRequest.AddParameter("ADDRESS1", HashValues.Item("ADDRESS1"), DataRequest.datatype.varchar)
        End If

        ' Gaps inside a group are allowed. With ADDRESS1 and ADDRESS3 present and ADDRESS2 absent,
        ' the request holds ADDRESS1 directly followed by ADDRESS3, and nothing fills the missing
        ' slot.
        If HashValues.Contains("ADDRESS2") Then
            MyRequest.AddParameter("ADDRESS2", HashValues.Item("ADDRESS2"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("ADDRESS3") Then
            MyRequest.AddParameter("ADDRESS3", HashValues.Item("ADDRESS3"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("ADDRESS4") Then
            MyRequest.AddParameter("ADDRESS4", HashValues.Item("ADDRESS4"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("ADDRESS5") Then
            MyRequest.AddParameter("ADDRESS5", HashValues.Item("ADDRESS5"), DataRequest.datatype.varchar)
        End If

        ' COUNTRY has three keys, fewer than ADDRESS. With every key present, COUNTRY1 to COUNTRY3
        ' occupy positions 10 to 12.
        If HashValues.Contains("COUNTRY1") Then
            MyRequest.AddParameter("COUNTRY1", HashValues.Item("COUNTRY1"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("COUNTRY2") Then
            MyRequest.AddParameter("COUNTRY2", HashValues.Item("COUNTRY2"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("COUNTRY3") Then
            MyRequest.AddParameter("COUNTRY3", HashValues.Item("COUNTRY3"), DataRequest.datatype.varchar)
        End If

        ' In a full table, URL1 to URL4 and EMAIL1 to EMAIL4 take positions 13 to 20.
        If HashValues.Contains("URL1") Then
            MyRequest.AddParameter("URL1", HashValues.Item("URL1"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("URL2") Then
            MyRequest.AddParameter("URL2", HashValues.Item("URL2"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("URL3") Then
            MyRequest.AddParameter("URL3", HashValues.Item("URL3"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("URL4") Then
            MyRequest.AddParameter("URL4", HashValues.Item("URL4"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("EMAIL1") Then
            MyRequest.AddParameter("EMAIL1", HashValues.Item("EMAIL1"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("EMAIL2") Then
            MyRequest.AddParameter("EMAIL2", HashValues.Item("EMAIL2"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("EMAIL3") Then
            MyRequest.AddParameter("EMAIL3", HashValues.Item("EMAIL3"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("EMAIL4") Then
            MyRequest.AddParameter("EMAIL4", HashValues.Item("EMAIL4"), DataRequest.datatype.varchar)
        End If

        ' FAX and MOBILE each stop at two keys, while PHONE runs to five. These bounds come only
        ' from the If blocks written here.
        If HashValues.Contains("FAX1") Then
            MyRequest.AddParameter("FAX1", HashValues.Item("FAX1"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("FAX2") Then
            MyRequest.AddParameter("FAX2", HashValues.Item("FAX2"), DataRequest.datatype.varchar)
        End If

        ' In a full table, PHONE1 to PHONE5 hold positions 23 to 27, and MOBILE1 and MOBILE2
        ' follow at 28 and 29.
        If HashValues.Contains("PHONE1") Then
            MyRequest.AddParameter("PHONE1", HashValues.Item("PHONE1"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("PHONE2") Then
            MyRequest.AddParameter("PHONE2", HashValues.Item("PHONE2"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("PHONE3") Then
            MyRequest.AddParameter("PHONE3", HashValues.Item("PHONE3"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("PHONE4") Then
            MyRequest.AddParameter("PHONE4", HashValues.Item("PHONE4"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("PHONE5") Then
            MyRequest.AddParameter("PHONE5", HashValues.Item("PHONE5"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("MOBILE1") Then
            MyRequest.AddParameter("MOBILE1", HashValues.Item("MOBILE1"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("MOBILE2") Then
            MyRequest.AddParameter("MOBILE2", HashValues.Item("MOBILE2"), DataRequest.datatype.varchar)
        End If

        ' VERSION1 to VERSION5 and STATUS1 to STATUS5 are the last ten varchar keys before the
        ' NOTES run. Together they hold positions 30 to 39 in a full table.
        If HashValues.Contains("VERSION1") Then
            MyRequest.AddParameter("VERSION1", HashValues.Item("VERSION1"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("VERSION2") Then
            MyRequest.AddParameter("VERSION2", HashValues.Item("VERSION2"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("VERSION3") Then
            MyRequest.AddParameter("VERSION3", HashValues.Item("VERSION3"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("VERSION4") Then
            MyRequest.AddParameter("VERSION4", HashValues.Item("VERSION4"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("VERSION5") Then
            MyRequest.AddParameter("VERSION5", HashValues.Item("VERSION5"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("STATUS1") Then
            MyRequest.AddParameter("STATUS1", HashValues.Item("STATUS1"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("STATUS2") Then
            MyRequest.AddParameter("STATUS2", HashValues.Item("STATUS2"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("STATUS3") Then
            MyRequest.AddParameter("STATUS3", HashValues.Item("STATUS3"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("STATUS4") Then
            MyRequest.AddParameter("STATUS4", HashValues.Item("STATUS4"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("STATUS5") Then
            MyRequest.AddParameter("STATUS5", HashValues.Item("STATUS5"), DataRequest.datatype.varchar)
        End If

        ' NOTES1 to NOTES5 are the only keys sent with the text type.
        If HashValues.Contains("NOTES1") Then
            ' In a full table, NOTES1 to NOTES5 are parameters 40 to 44, between STATUS5 and
            ' VALUE1.
            MyRequest.AddParameter("NOTES1", HashValues.Item("NOTES1"), DataRequest.datatype.text)
        End If

        If HashValues.Contains("NOTES2") Then
            MyRequest.AddParameter("NOTES2", HashValues.Item("NOTES2"), DataRequest.datatype.text)
        End If

        If HashValues.Contains("NOTES3") Then
            MyRequest.AddParameter("NOTES3", HashValues.Item("NOTES3"), DataRequest.datatype.text)
        End If

        If HashValues.Contains("NOTES4") Then
            MyRequest.AddParameter("NOTES4", HashValues.Item("NOTES4"), DataRequest.datatype.text)
        End If

        If HashValues.Contains("NOTES5") Then
            MyRequest.AddParameter("NOTES5", HashValues.Item("NOTES5"), DataRequest.datatype.text)
        End If

        ' VALUE1 to VALUE20 form the largest group. With every key present they take positions 45
        ' to 64, so adding or dropping a single key before this point shifts all twenty of them.
        If HashValues.Contains("VALUE1") Then
            MyRequest.AddParameter("VALUE1", HashValues.Item("VALUE1"))
        End If

        If HashValues.Contains("VALUE2") Then
            MyRequest.AddParameter("VALUE2", HashValues.Item("VALUE2"))
        End If

        If HashValues.Contains("VALUE3") Then
            MyRequest.AddParameter("VALUE3", HashValues.Item("VALUE3"))
        End If

        If HashValues.Contains("VALUE4") Then
            MyRequest.AddParameter("VALUE4", HashValues.Item("VALUE4"))
        End If

        If HashValues.Contains("VALUE5") Then
            MyRequest.AddParameter("VALUE5", HashValues.Item("VALUE5"))
        End If

        If HashValues.Contains("VALUE6") Then
            MyRequest.AddParameter("VALUE6", HashValues.Item("VALUE6"))
        End If

        If HashValues.Contains("VALUE7") Then
            MyRequest.AddParameter("VALUE7", HashValues.Item("VALUE7"))
        End If

        If HashValues.Contains("VALUE8") Then
            MyRequest.AddParameter("VALUE8", HashValues.Item("VALUE8"))
        End If

        If HashValues.Contains("VALUE9") Then
            MyRequest.AddParameter("VALUE9", HashValues.Item("VALUE9"))
        End If

        If HashValues.Contains("VALUE10") Then
            MyRequest.AddParameter("VALUE10", HashValues.Item("VALUE10"))
        End If

        If HashValues.Contains("VALUE11") Then
            MyRequest.AddParameter("VALUE11", HashValues.Item("VALUE11"))
        End If

        If HashValues.Contains("VALUE12") Then
            MyRequest.AddParameter("VALUE12", HashValues.Item("VALUE12"))
        End If

        If HashValues.Contains("VALUE13") Then
            MyRequest.AddParameter("VALUE13", HashValues.Item("VALUE13"))
        End If

        If HashValues.Contains("VALUE14") Then
            MyRequest.AddParameter("VALUE14", HashValues.Item("VALUE14"))
        End If

        If HashValues.Contains("VALUE15") Then
            MyRequest.AddParameter("VALUE15", HashValues.Item("VALUE15"))
        End If

        If HashValues.Contains("VALUE16") Then
            MyRequest.AddParameter("VALUE16", HashValues.Item("VALUE16"))
        End If

        If HashValues.Contains("VALUE17") Then
            MyRequest.AddParameter("VALUE17", HashValues.Item("VALUE17"))
        End If

        If HashValues.Contains("VALUE18") Then
            MyRequest.AddParameter("VALUE18", HashValues.Item("VALUE18"))
        End If

        If HashValues.Contains("VALUE19") Then
            MyRequest.AddParameter("VALUE19", HashValues.Item("VALUE19"))
        End If

        If HashValues.Contains("VALUE20") Then
            MyRequest.AddParameter("VALUE20", HashValues.Item("VALUE20"))
        End If

        ' USER_ID1 to USER_ID10 follow at positions 65 to 74 in a full table.
        If HashValues.Contains("USER_ID1") Then
            MyRequest.AddParameter("USER_ID1", HashValues.Item("USER_ID1"))
        End If

        If HashValues.Contains("USER_ID2") Then
            MyRequest.AddParameter("USER_ID2", HashValues.Item("USER_ID2"))
        End If

        If HashValues.Contains("USER_ID3") Then
            MyRequest.AddParameter("USER_ID3", HashValues.Item("USER_ID3"))
        End If

        If HashValues.Contains("USER_ID4") Then
            MyRequest.AddParameter("USER_ID4", HashValues.Item("USER_ID4"))
        End If

        If HashValues.Contains("USER_ID5") Then
            MyRequest.AddParameter("USER_ID5", HashValues.Item("USER_ID5"))
        End If

        If HashValues.Contains("USER_ID6") Then
            MyRequest.AddParameter("USER_ID6", HashValues.Item("USER_ID6"))
        End If

        If HashValues.Contains("USER_ID7") Then
            MyRequest.AddParameter("USER_ID7", HashValues.Item("USER_ID7"))
        End If

        If HashValues.Contains("USER_ID8") Then
            MyRequest.AddParameter("USER_ID8", HashValues.Item("USER_ID8"))
        End If

        If HashValues.Contains("USER_ID9") Then
            MyRequest.AddParameter("USER_ID9", HashValues.Item("USER_ID9"))
        End If

        If HashValues.Contains("USER_ID10") Then
            MyRequest.AddParameter("USER_ID10", HashValues.Item("USER_ID10"))
        End If

        ' REF1 to REF5 close the untyped run that began at VALUE1. A full table places them at 75
        ' to 79.
        If HashValues.Contains("REF1") Then
            MyRequest.AddParameter("REF1", HashValues.Item("REF1"))
        End If

        If HashValues.Contains("REF2") Then
            MyRequest.AddParameter("REF2", HashValues.Item("REF2"))
        End If

        If HashValues.Contains("REF3") Then
            MyRequest.AddParameter("REF3", HashValues.Item("REF3"))
        End If

        If HashValues.Contains("REF4") Then
            MyRequest.AddParameter("REF4", HashValues.Item("REF4"))
        End If

        If HashValues.Contains("REF5") Then
            MyRequest.AddParameter("REF5", HashValues.Item("REF5"))
        End If

        ' DATE1 to DATE10 are passed as date_. The value is handed over as stored, so any parsing
        ' or conversion happens inside DataRequest or the database.
        If HashValues.Contains("DATE1") Then
            ' In a full table, DATE1 to DATE10 sit at positions 80 to 89 and TIME1 to TIME5 at 90
            ' to 94.
            MyRequest.AddParameter("DATE1", HashValues.Item("DATE1"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("DATE2") Then
            MyRequest.AddParameter("DATE2", HashValues.Item("DATE2"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("DATE3") Then
            MyRequest.AddParameter("DATE3", HashValues.Item("DATE3"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("DATE4") Then
            MyRequest.AddParameter("DATE4", HashValues.Item("DATE4"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("DATE5") Then
            MyRequest.AddParameter("DATE5", HashValues.Item("DATE5"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("DATE6") Then
            MyRequest.AddParameter("DATE6", HashValues.Item("DATE6"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("DATE7") Then
            MyRequest.AddParameter("DATE7", HashValues.Item("DATE7"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("DATE8") Then
            MyRequest.AddParameter("DATE8", HashValues.Item("DATE8"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("DATE9") Then
            MyRequest.AddParameter("DATE9", HashValues.Item("DATE9"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("DATE10") Then
            MyRequest.AddParameter("DATE10", HashValues.Item("DATE10"), DataRequest.datatype.date_)
        End If

        ' TIME1 to TIME5 use the same date_ type as the DATE keys, so a time of day travels as a
        ' date value.
        If HashValues.Contains("TIME1") Then
            MyRequest.AddParameter("TIME1", HashValues.Item("TIME1"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("TIME2") Then
            MyRequest.AddParameter("TIME2", HashValues.Item("TIME2"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("TIME3") Then
            MyRequest.AddParameter("TIME3", HashValues.Item("TIME3"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("TIME4") Then
            MyRequest.AddParameter("TIME4", HashValues.Item("TIME4"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("TIME5") Then
            MyRequest.AddParameter("TIME5", HashValues.Item("TIME5"), DataRequest.datatype.date_)
        End If

        ' NODE_NO is parameter 95 when every key is present. Like the VALUE keys, it is added
        ' without a type argument.
        If HashValues.Contains("NODENO") Then
            ' The key is NODENO but the parameter it fills is named NODE_NO. A caller who uses
            ' NODE_NO as the key gets no parameter at all, because only the NODENO spelling is
            ' checked.
            MyRequest.AddParameter("NODE_NO", HashValues.Item("NODENO"))
        End If

        ' FLAGS1 to FLAGS10 and DONE_MARKER are passed as bool_. The value goes over as it sits in
        ' the Hashtable, with no conversion in this method.
        If HashValues.Contains("FLAGS1") Then
            ' Only the key's presence is tested, so a FLAGS key holding False still adds a
            ' parameter. In a full table, FLAGS1 to FLAGS10 occupy positions 96 to 105.
            MyRequest.AddParameter("FLAGS1", HashValues.Item("FLAGS1"), DataRequest.datatype.bool_)
        End If

        If HashValues.Contains("FLAGS2") Then
            MyRequest.AddParameter("FLAGS2", HashValues.Item("FLAGS2"), DataRequest.datatype.bool_)
        End If

        If HashValues.Contains("FLAGS3") Then
            MyRequest.AddParameter("FLAGS3", HashValues.Item("FLAGS3"), DataRequest.datatype.bool_)
        End If

        If HashValues.Contains("FLAGS4") Then
            MyRequest.AddParameter("FLAGS4", HashValues.Item("FLAGS4"), DataRequest.datatype.bool_)
        End If

        If HashValues.Contains("FLAGS5") Then
            MyRequest.AddParameter("FLAGS5", HashValues.Item("FLAGS5"), DataRequest.datatype.bool_)
        End If

        If HashValues.Contains("FLAGS6") Then
            MyRequest.AddParameter("FLAGS6", HashValues.Item("FLAGS6"), DataRequest.datatype.bool_)
        End If

        If HashValues.Contains("FLAGS7") Then
            MyRequest.AddParameter("FLAGS7", HashValues.Item("FLAGS7"), DataRequest.datatype.bool_)
        End If

        If HashValues.Contains("FLAGS8") Then
            MyRequest.AddParameter("FLAGS8", HashValues.Item("FLAGS8"), DataRequest.datatype.bool_)
        End If

        If HashValues.Contains("FLAGS9") Then
            MyRequest.AddParameter("FLAGS9", HashValues.Item("FLAGS9"), DataRequest.datatype.bool_)
        End If

        If HashValues.Contains("FLAGS10") Then
            MyRequest.AddParameter("FLAGS10", HashValues.Item("FLAGS10"), DataRequest.datatype.bool_)
        End If

        ' LINE_NO keeps the same spelling as its key, unlike NODENO above.
        If HashValues.Contains("LINE_NO") Then
            ' In a full table, LINE_NO is parameter 106, directly after FLAGS10, and
            ' VISIT_FREQ_DAYS follows at 107.
            MyRequest.AddParameter("LINE_NO", HashValues.Item("LINE_NO"))
        End If

        If HashValues.Contains("VISIT_FREQ_DAYS") Then
            ' VISIT_FREQ_DAYS is the only key sent with the int type. TABLENO, NODENO, LINE_NO and
            ' the VALUE, USER_ID and REF groups carry no type argument at all.
            MyRequest.AddParameter("VISIT_FREQ_DAYS", HashValues.Item("VISIT_FREQ_DAYS"), DataRequest.datatype.int)
        End If

        If HashValues.Contains("ASSIGNED_USER_ID") Then
            ' ASSIGNED_USER_ID is sent as varchar, while USER_ID1 to USER_ID10 above carry no
            ' type. The same value can therefore reach the procedure with a different declared
            ' type, depending on which key holds it.
            MyRequest.AddParameter("ASSIGNED_USER_ID", HashValues.Item("ASSIGNED_USER_ID"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("NEXT_VISIT_DATE") Then
            ' NEXT_VISIT_DATE, SCHEDULED_START and SCHEDULED_FINISH also use date_. With DATE1 to
            ' DATE10 and TIME1 to TIME5, that makes eighteen date_ parameters.
            MyRequest.AddParameter("NEXT_VISIT_DATE", HashValues.Item("NEXT_VISIT_DATE"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("DONE_MARKER") Then
            ' DONE_MARKER and FLAGS1 to FLAGS10 make eleven bool_ parameters. DONE_MARKER sits at
            ' position 110 in a full table.
            MyRequest.AddParameter("DONE_MARKER", HashValues.Item("DONE_MARKER"), DataRequest.datatype.bool_)
        End If

        If HashValues.Contains("SCHEDULED_START") Then
            ' No order between SCHEDULED_START and SCHEDULED_FINISH is checked here. Each is added
            ' only when its own key is present, so either can be sent without the other.
            MyRequest.AddParameter("SCHEDULED_START", HashValues.Item("SCHEDULED_START"), DataRequest.datatype.date_)
        End If

        If HashValues.Contains("SCHEDULED_FINISH") Then
            MyRequest.AddParameter("SCHEDULED_FINISH", HashValues.Item("SCHEDULED_FINISH"), DataRequest.datatype.date_)
        End If

        ' UPDATE_TIMEPERIOD and UPDATE_ID are separate keys from TIMEPERIOD and ID. Supplying one
        ' pair never fills the other.
        If HashValues.Contains("UPDATE_TIMEPERIOD") Then
            ' UPDATE_TIMEPERIOD and UPDATE_ID are the last two possible parameters, at positions
            ' 113 and 114 when every key is present.
            MyRequest.AddParameter("UPDATE_TIMEPERIOD", HashValues.Item("UPDATE_TIMEPERIOD"), DataRequest.datatype.varchar)
        End If

        If HashValues.Contains("UPDATE_ID") Then
            ' The method tests exactly 114 keys. Any other key in the Hashtable is never read and
            ' raises no error.
            MyRequest.AddParameter("UPDATE_ID", HashValues.Item("UPDATE_ID"), DataRequest.datatype.varchar)
        End If

        ' _Helper is declared As Object, so ExecuteNonQuery is bound at run time. If the helper
        ' has no such member, this line throws MissingMemberException. If _Helper is Nothing, it
        ' throws NullReferenceException. Whatever the helper returns is converted to Integer on
        ' the way out.
        Return _Helper.ExecuteNonQuery(MyRequest)

    End Function

#End Region


End Class
