Imports Oracle.DataAccess.Client
Imports PrivaNor
Imports Xunit

' The rules the data layer (123 PrivaNor, 062 Oracle helper) and 099's password encryption give every job.
Public Class DataLayerTests

    ''' <summary>
    ''' Checks how DataRequest names parameters for each provider, how the Oracle helper maps
    ''' datatype names to OracleDbType, and that the password encoding round-trips.
    ''' </summary>
    <Fact>
    Public Sub AddParameter_PrefixesTheNameForTheProvider()
        Dim sql As New DataRequest("SqlServer"), ora As New DataRequest("Oracle")
        sql.AddParameter("USER_ID", 7, DataRequest.datatype.num)
        ora.AddParameter("USER_ID", 7)
        ' RequestParameters is read from index 1 here. SQL Server names get an "@" prefix and
        ' Oracle names a "P" prefix.
        Assert.Equal("@USER_ID", sql.RequestParameters(1).ParamName)
        Assert.Equal("PUSER_ID", ora.RequestParameters(1).ParamName)
        ' A parameter added without a datatype defaults to _String.
        Assert.Equal(DataRequest.datatype._String, ora.RequestParameters(1).ParamType)
    End Sub

    <Fact>
    Public Sub DatatypeNames_MapLikeTheKindTheyName()
        Dim helper As New MM_Oracle_DBConnection.OracleDataHelper()
        Assert.Equal(OracleDbType.Int32, helper.CheckDatatype(DataRequest.datatype.ctypenumber))
        Assert.Equal(OracleDbType.NVarchar2, helper.CheckDatatype(DataRequest.datatype.str))
        Assert.Equal(OracleDbType.Varchar2, helper.CheckDatatype(DataRequest.datatype.dVarChar))
        Assert.Equal(OracleDbType.Date, helper.CheckDatatype(DataRequest.datatype.date_))
        Assert.Equal(OracleDbType.Clob, helper.CheckDatatype(DataRequest.datatype.memo))
    End Sub

    <Fact>
    Public Sub Password_AsUserStoresIt_DecodesForAddNewUser()
        Dim stored As String = New LANMETEC.ENCRYPTION.Encryption().EncodeEncryption("SECRET")
        ' The stored form must differ from the plain password yet decode back to it exactly.
        Assert.NotEqual("SECRET", stored)
        Assert.Equal("SECRET", New LANMETEC.ENCRYPTION.Encryption().DecodeEncryption(stored))
    End Sub

End Class
