Imports System.IO
Imports MailgaMail

''' <summary>The shared module's database functions and the registry access, called as the programs call them.</summary>
Public Class ModuleTests

    ''' <summary>
    ''' Each test object gets a new program folder, so every fact starts from an empty database
    ''' built from the schema.
    ''' </summary>
    Private ReadOnly Db As String = Path.Combine(NewProgramFolder(), "MailgaMail.mgm")

    ''' <summary>
    ''' Leaves cn1 open on a WatchTable holding one checked and one unchecked address; the caller
    ''' must close it with DBClose.
    ''' </summary>
    Private Sub OpenWithTwoWatchedAddresses()
        Store(Db, {Watch("mgwatch"), Watch("mgother", Checked:=False)}, {})
        Assert.True(DBOpen(cn1, Db, "t"))
    End Sub

    <Fact>
    Public Sub DistinctCountAndRowsFilterTheSourceRows()
        OpenWithTwoWatchedAddresses()
        Dim count, recCnt As Integer
        ' Only mgwatch has ReceiveStatus TRUE, so the distinct count is 1, and the later reader
        ' dr1 holds exactly one row.
        Assert.True(RecordDistinctCountGet(cn1, cmd1, dr1, Db, "WatchTable", "ReceiveStatus = TRUE", "MAddr", count, "t"))
        Assert.Equal(1, count)
        Assert.True(RecordDistinctGet(cn1, cmd1, dr1, Db, "WatchTable", "ReceiveStatus = TRUE", "MAddr", recCnt, "t"))
        Assert.Equal("mgwatch@localhost", dr1.GetString(0))
        Assert.False(dr1.Read())
        DBClose(cn1, "t")
    End Sub

    <Fact>
    Public Sub UpdateOfAWholeTableKeepsItsRowsWhenTheInsertFails()
        OpenWithTwoWatchedAddresses()
        ' An empty key and field list with one value makes RecordUpdate fail; both stored rows
        ' must still be there afterwards.
        Assert.False(RecordUpdate(cn1, cmd1, dr1, Db, "WatchTable", "", "", "'one value'", "t"))
        DBClose(cn1, "t")
        Assert.Equal(2, Query(Db, "SELECT MAddr FROM WatchTable").Count)
    End Sub

    <Fact>
    Public Sub DeletingFromAMissingRegistryKeyDoesNothing()
        Assert.True(DeleteReg("Software\MailgaMail\Missing", "SWidth"))
    End Sub
End Class
