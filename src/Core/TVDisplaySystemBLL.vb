Imports System.IO
Imports Mono.Data.Sqlite
Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core

    ' The display units, their rooms and the clinics, kept in the SQLite database TVDisplay.db in the data folder.
    Public Class TVDisplaySystemBLL

        ''' <summary>
        ''' Shared head of every unit read. The LEFT JOIN keeps a unit whose clinic row is missing,
        ''' with a NULL MHC_DESC. Type spells out TDC_TYPE and is NULL for any code outside the six
        ''' listed. The trailing space lets callers append WHERE directly.
        ''' </summary>
        Private Const UnitSelect As String =
            "SELECT U.*, C.MHC_DESC, CASE U.TDC_TYPE WHEN 'DRC' THEN 'Dr Consulting' WHEN 'RDR' THEN 'Radiology Room' " &
            "WHEN 'PDR' THEN 'Pharmacy Dispensing' WHEN 'PBR' THEN 'Pharmacy Billing' WHEN 'LRD' THEN 'Lab Result Delivery' " &
            "WHEN 'OPR' THEN 'OP Reception' END AS Type FROM TV_DISPLAY_UNIT U LEFT JOIN CLINIC C ON C.MH_CODE = U.MH_CODE "

        Private Shared ReadOnly UnitColumns As String() = {
            "MH_CODE", "TDC_SHORTCODE", "TDC_DESC", "TDC_DISPLAYTITLE", "TDC_TYPE", "TDC_IPTV", "TDC_IPADDRESS", "TDN_NOTOKENS",
            "TDC_PID", "TDC_PNAME", "TDC_PPHOTO", "TDC_PGENDERAGE", "TDC_PCALLROOM", "TDC_SCROLLNEWS", "TDC_STATUS",
            "TDC_TOKENVIEW", "TDC_TOKENSPEECH", "TDC_BILLNO", "TDC_DOCTORVIEW", "TDC_VIDEODISPLAY", "TDC_VIDEOPOS",
            "TDN_VIDEOWIDTHPERC", "TDN_VIDEOHEIGHTPERC", "TDN_FONTSIZEPROPORTION", "TDC_SHOWHEADER",
            "TDN_DOCTORSCROLLDURATION", "TDN_MSGSCROLLDURATION", "US_CODE", "EDD_DATE"}

        ' The clinic's units, or the one unit displaySlno names when it is not 0.
        Public Function LoadDisplayUnit(ByVal clinicCode As String, ByVal displaySlno As Integer) As DataTable
            ' With displaySlno 0 the test @p1 = 0 holds on every row, so the whole clinic list
            ' comes back. With 5 it returns unit 5, and only if the unit belongs to the clinic. A
            ' Nothing or empty clinicCode binds as NULL, which equals nothing, so the table is
            ' empty.
            Return Query(UnitSelect & "WHERE U.MH_CODE = @p0 AND (@p1 = 0 OR U.TDN_SLNO = @p1) ORDER BY U.TDN_SLNO", clinicCode, displaySlno)
        End Function

        ''' <summary>
        ''' Every clinic's code and description, sorted by description, for the clinic list.
        ''' </summary>
        Public Function GetMultiClinic() As DataTable
            Return Query("SELECT MH_CODE, MHC_DESC FROM CLINIC ORDER BY MHC_DESC")
        End Function

        ' The rooms mapped to the unit.
        Public Function GetManageDisplay(ByVal clinicCode As String, ByVal displaySlno As Integer) As DataTable
            ' The join to TV_DISPLAY_UNIT ties the unit to the clinic, so a unit number from
            ' another clinic returns no rows.
            Return Query("SELECT M.TDN_SLNO, R.TRN_SLNO, R.TRC_DISPLAYNAME FROM TV_DISPLAY_ROOM M " &
                         "JOIN ROOM R ON R.TRN_SLNO = M.TRN_SLNO JOIN TV_DISPLAY_UNIT U ON U.TDN_SLNO = M.TDN_SLNO " &
                         "WHERE U.MH_CODE = @p0 AND M.TDN_SLNO = @p1 ORDER BY R.TRC_DISPLAYNAME", clinicCode, displaySlno)
        End Function

        ' The clinic's rooms of the display type that are not in selectedRooms (a list such as "0,4,7").
        ' The page passes equipment and doctor empty; rooms hold neither, so they filter nothing.
        Public Function GetDisplayRoomForEqAndDoc(ByVal clinicCode As String, ByVal equipment As String, ByVal selectedRooms As String,
                                                  ByVal displayType As String, ByVal doctor As String) As DataTable
            ' Commas around both sides make only whole numbers match. "0,4,7" becomes ",0,4,7,";
            ' room 4 looks for ",4,", finds it and is left out, while room 47 looks for ",47," and
            ' stays. An empty list binds NULL, instr then gives NULL, and no room passes.
            Return Query("SELECT TRN_SLNO, TRC_DISPLAYNAME FROM ROOM WHERE MH_CODE = @p0 AND TRC_TYPE = @p1 " &
                         "AND instr(',' || @p2 || ',', ',' || TRN_SLNO || ',') = 0 ORDER BY TRC_DISPLAYNAME",
                         clinicCode, displayType, selectedRooms)
        End Function

        ' The clinic's units that show this TV No.
        Public Function CheckIPAddress(ByVal clinicCode As String, ByVal tvNo As String) As DataTable
            ' The page only counts the rows returned. An empty TV No binds as NULL and matches no
            ' unit.
            Return Query("SELECT TDN_SLNO FROM TV_DISPLAY_UNIT WHERE MH_CODE = @p0 AND TDC_IPADDRESS = @p1", clinicCode, tvNo)
        End Function

        ' mode "" adds the unit, "E" updates it and "D" deletes it (with its room mappings), by TDN_SLNO.
        Public Function SaveTVDisplayUnit(ByVal unit As TVDisplayUnitDto, ByVal mode As String) As Boolean
            ' Same order as UnitColumns, with TDN_SLNO last as the key of the update.
            Dim values As Object() = {
                unit.MHCode, unit.TDC_SHORTCODE, unit.TDC_DESC, unit.TDC_DISPLAYTITLE, unit.TDC_TYPE, unit.TDC_IPTV, unit.TDC_IPADDRESS,
                unit.TDN_NOTOKENS, unit.TDC_PID, unit.TDC_PNAME, unit.TDC_PPHOTO, unit.TDC_PGENDERAGE, unit.TDC_PCALLROOM,
                unit.TDC_SCROLLNEWS, unit.TDC_STATUS, unit.TDC_TOKENVIEW, unit.TDC_TOKENSPEECH, unit.TDC_BILLNO, unit.TDC_DOCTORVIEW,
                unit.TDC_VIDEODISPLAY, unit.TDC_VIDEOPOS, unit.TDN_VIDEOWIDTHPERC, unit.TDN_VIDEOHEIGHTPERC,
                unit.TDN_FONTSIZEPROPORTION, unit.TDC_SHOWHEADER, unit.TDN_DOCTORSCROLLDURATION, unit.TDN_MSGSCROLLDURATION,
                unit.US_CODE, unit.EDD_Date, unit.TDN_SLNO}
            Dim names As String() = UnitColumns.Select(Function(column, i) "@p" & i).ToArray()
            Select Case mode
                Case ""
                    Return Execute("INSERT INTO TV_DISPLAY_UNIT (" & String.Join(", ", UnitColumns) & ") VALUES (" & String.Join(", ", names) & ")", values) > 0
                Case "E"
                    ' Builds "MH_CODE = @p0, ..., EDD_DATE = @p28 WHERE TDN_SLNO = @p29", so every
                    ' column is rewritten. A number with no row updates nothing and returns False.
                    Return Execute("UPDATE TV_DISPLAY_UNIT SET " & String.Join(", ", UnitColumns.Select(Function(column, i) column & " = " & names(i))) &
                                   " WHERE TDN_SLNO = @p" & UnitColumns.Length, values) > 0
                Case "D"
                    ' Matches the clinic as well as the number. When nothing is deleted it returns
                    ' False before the room mappings are touched.
                    If Execute("DELETE FROM TV_DISPLAY_UNIT WHERE TDN_SLNO = @p0 AND MH_CODE = @p1", unit.TDN_SLNO, unit.MHCode) = 0 Then Return False
                    ' The mapping count is ignored, so a unit with no rooms still counts as
                    ' deleted. Each delete opens its own connection.
                    Execute("DELETE FROM TV_DISPLAY_ROOM WHERE TDN_SLNO = @p0", unit.TDN_SLNO)
                    Return True
            End Select
            ' Any other mode, such as the "M" the page holds while rooms are managed, writes
            ' nothing and reports failure.
            Return False
        End Function

        ''' <summary>
        ''' The page keeps a room from being mapped twice by offering only rooms not already in the
        ''' unit's list.
        ''' </summary>
        Public Function SaveRoomMapping(ByVal roomSlno As Integer, ByVal displaySlno As Integer) As Boolean
            Return Execute("INSERT INTO TV_DISPLAY_ROOM (TRN_SLNO, TDN_SLNO) VALUES (@p0, @p1)", roomSlno, displaySlno) > 0
        End Function

        ' Unmaps the room from the unit; the mapping keeps no history, so userCode is not stored.
        Public Function DeleteManageDispaly(ByVal roomSlno As Integer, ByVal displaySlno As Integer, ByVal userCode As String) As Boolean
            Return Execute("DELETE FROM TV_DISPLAY_ROOM WHERE TRN_SLNO = @p0 AND TDN_SLNO = @p1", roomSlno, displaySlno) > 0
        End Function

        ''' <summary>
        ''' Each call opens a fresh connection, fills a new table and disposes both. Fill copies the
        ''' rows, so the table stays usable after the connection closes.
        ''' </summary>
        Private Function Query(ByVal sql As String, ByVal ParamArray values As Object()) As DataTable
            Dim table As New DataTable()
            Using connection As SqliteConnection = Connect(), adapter As New SqliteDataAdapter(Command(connection, sql, values))
                adapter.Fill(table)
            End Using
            Return table
        End Function

        Private Function Execute(ByVal sql As String, ByVal ParamArray values As Object()) As Integer
            Using connection As SqliteConnection = Connect()
                Return Command(connection, sql, values).ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' Returns an open connection that the caller must dispose. The file lives in DataFolder,
        ''' so TV_DATA_DIR moves it.
        ''' </summary>
        Private Function Connect() As SqliteConnection
            Dim connection As New SqliteConnection("Data Source=" & Path.Combine(GenFunction.DataFolder(), "TVDisplay.db") & ";Version=3")
            connection.Open()
            Return connection
        End Function

        ' Binds the values as @p0, @p1, ...; Nothing and "" are stored as NULL.
        Private Function Command(ByVal connection As SqliteConnection, ByVal sql As String, ByVal values As Object()) As SqliteCommand
            Dim result As New SqliteCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                ' For example, a TDC_IPADDRESS of "" is stored as NULL and reads back as DBNull,
                ' while an Integer 0 is not equal to "" and stays 0.
                result.Parameters.AddWithValue("@p" & i, If(values(i) Is Nothing OrElse values(i).Equals(""), DBNull.Value, values(i)))
            Next
            Return result
        End Function

    End Class

End Namespace
