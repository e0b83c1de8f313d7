Imports System.Data
Imports System.Data.SqlClient
Imports System.Math

''' <summary>
''' Page showing one state's full name and a read-only grid of that state's guests, filtered
''' from a DataSet kept in Session.
''' </summary>
Public Class WebForm1
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim configurationAppSettings As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader
        Me.SqlSelectCommand1 = New System.Data.SqlClient.SqlCommand
        Me.conCottages = New System.Data.SqlClient.SqlConnection
        Me.SqlInsertCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlUpdateCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlDeleteCommand1 = New System.Data.SqlClient.SqlCommand
        Me.daStates = New System.Data.SqlClient.SqlDataAdapter
        Me.SqlSelectCommand2 = New System.Data.SqlClient.SqlCommand
        Me.SqlInsertCommand2 = New System.Data.SqlClient.SqlCommand
        Me.SqlUpdateCommand2 = New System.Data.SqlClient.SqlCommand
        Me.SqlDeleteCommand2 = New System.Data.SqlClient.SqlCommand
        Me.daGuests = New System.Data.SqlClient.SqlDataAdapter
        Me.DsStatesGuests1 = New Ch8_Two_Tables_Read_Only.dsStatesGuests
        CType(Me.DsStatesGuests1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'SqlSelectCommand1
        '
        Me.SqlSelectCommand1.CommandText = "SELECT StateCode, StateName FROM States"
        Me.SqlSelectCommand1.Connection = Me.conCottages
        '
        'conCottages
        '
        Me.conCottages.ConnectionString = CType(configurationAppSettings.GetValue("conCottages.ConnectionString", GetType(System.String)), String)
        '
        'SqlInsertCommand1
        '
        Me.SqlInsertCommand1.CommandText = "INSERT INTO States(StateCode, StateName) VALUES (@StateCode, @StateName); SELECT "& _
        "StateCode, StateName FROM States WHERE (StateCode = @StateCode)"
        Me.SqlInsertCommand1.Connection = Me.conCottages
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StateCode", System.Data.SqlDbType.NVarChar, 50, "StateCode"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StateName", System.Data.SqlDbType.NVarChar, 50, "StateName"))
        '
        'SqlUpdateCommand1
        '
        Me.SqlUpdateCommand1.CommandText = "UPDATE States SET StateCode = @StateCode, StateName = @StateName WHERE (StateCode"& _
        " = @Original_StateCode) AND (StateName = @Original_StateName OR @Original_StateN"& _
        "ame IS NULL AND StateName IS NULL); SELECT StateCode, StateName FROM States WHER"& _
        "E (StateCode = @StateCode)"
        Me.SqlUpdateCommand1.Connection = Me.conCottages
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StateCode", System.Data.SqlDbType.NVarChar, 50, "StateCode"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StateName", System.Data.SqlDbType.NVarChar, 50, "StateName"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_StateCode", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "StateCode", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_StateName", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "StateName", System.Data.DataRowVersion.Original, Nothing))
        '
        'SqlDeleteCommand1
        '
        Me.SqlDeleteCommand1.CommandText = "DELETE FROM States WHERE (StateCode = @Original_StateCode) AND (StateName = @Orig"& _
        "inal_StateName OR @Original_StateName IS NULL AND StateName IS NULL)"
        Me.SqlDeleteCommand1.Connection = Me.conCottages
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_StateCode", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "StateCode", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_StateName", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "StateName", System.Data.DataRowVersion.Original, Nothing))
        '
        'daStates
        '
        Me.daStates.DeleteCommand = Me.SqlDeleteCommand1
        Me.daStates.InsertCommand = Me.SqlInsertCommand1
        Me.daStates.SelectCommand = Me.SqlSelectCommand1
        Me.daStates.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "States", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("StateCode", "StateCode"), New System.Data.Common.DataColumnMapping("StateName", "StateName")})})
        Me.daStates.UpdateCommand = Me.SqlUpdateCommand1
        '
        'SqlSelectCommand2
        '
        Me.SqlSelectCommand2.CommandText = "SELECT [Last Name], [First Name], Street, City, State, Zip, Phone, email, [Last V"& _
        "isit Date], Room FROM Guests"
        Me.SqlSelectCommand2.Connection = Me.conCottages
        '
        'SqlInsertCommand2
        '
        Me.SqlInsertCommand2.CommandText = "INSERT INTO Guests([Last Name], [First Name], Street, City, State, Zip, Phone, em"& _
        "ail, [Last Visit Date], Room) VALUES (@Param1, @Param2, @Street, @City, @State, "& _
        "@Zip, @Phone, @email, @Param3, @Room); SELECT [Last Name], [First Name], Street,"& _
        " City, State, Zip, Phone, email, [Last Visit Date], Room FROM Guests WHERE (Phon"& _
        "e = @Phone)"
        Me.SqlInsertCommand2.Connection = Me.conCottages
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param1", System.Data.SqlDbType.NVarChar, 15, "Last Name"))
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param2", System.Data.SqlDbType.NVarChar, 25, "First Name"))
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Street", System.Data.SqlDbType.NVarChar, 50, "Street"))
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@City", System.Data.SqlDbType.NVarChar, 25, "City"))
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@State", System.Data.SqlDbType.NVarChar, 2, "State"))
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Zip", System.Data.SqlDbType.NVarChar, 10, "Zip"))
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Phone", System.Data.SqlDbType.NVarChar, 12, "Phone"))
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@email", System.Data.SqlDbType.NVarChar, 30, "email"))
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param3", System.Data.SqlDbType.NVarChar, 50, "Last Visit Date"))
        Me.SqlInsertCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Room", System.Data.SqlDbType.NVarChar, 50, "Room"))
        '
        'SqlUpdateCommand2
        '
        Me.SqlUpdateCommand2.CommandText = "UPDATE Guests SET [Last Name] = @Param4, [First Name] = @Param5, Street = @Stree"& _
        "t, City = @City, State = @State, Zip = @Zip, Phone = @Phone, email = @email, [La"& _
        "st Visit Date] = @Param6, Room = @Room WHERE (Phone = @Original_Phone) AND (City"& _
        " = @Original_City OR @Original_City IS NULL AND City IS NULL) AND ([First Name] "& _
        "= @Original_First_Name OR @Original_First_Name IS NULL AND [First Name] IS NULL)"& _
        " AND ([Last Name] = @Original_Last_Name OR @Original_Last_Name IS NULL AND [Last"& _
        " Name] IS NULL) AND ([Last Visit Date] = @Original_Last_Visit_Date OR @Original_"& _
        "Last_Visit_Date IS NULL AND [Last Visit Date] IS NULL) AND (Room = @Original_Roo"& _
        "m OR @Original_Room IS NULL AND Room IS NULL) AND (State = @Original_State OR @Or"& _
        "iginal_State IS NULL AND State IS NULL) AND (Street = @Original_Street OR @Origin"& _
        "al_Street IS NULL AND Street IS NULL) AND (Zip = @Original_Zip OR @Original_Zip I"& _
        "S NULL AND Zip IS NULL) AND (email = @Original_email OR @Original_email IS NULL "& _
        "AND email IS NULL); SELECT [Last Name], [First Name], Street, City, State, Zip, P"& _
        "hone, email, [Last Visit Date], Room FROM Guests WHERE (Phone = @Phone)"
        Me.SqlUpdateCommand2.Connection = Me.conCottages
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param4", System.Data.SqlDbType.NVarChar, 15, "Last Name"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param5", System.Data.SqlDbType.NVarChar, 25, "First Name"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Street", System.Data.SqlDbType.NVarChar, 50, "Street"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@City", System.Data.SqlDbType.NVarChar, 25, "City"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@State", System.Data.SqlDbType.NVarChar, 2, "State"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Zip", System.Data.SqlDbType.NVarChar, 10, "Zip"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Phone", System.Data.SqlDbType.NVarChar, 12, "Phone"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@email", System.Data.SqlDbType.NVarChar, 30, "email"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param6", System.Data.SqlDbType.NVarChar, 50, "Last Visit Date"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Room", System.Data.SqlDbType.NVarChar, 50, "Room"))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Phone", System.Data.SqlDbType.NVarChar, 12, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Phone", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_City", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "City", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_First_Name", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "First Name", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Last_Name", System.Data.SqlDbType.NVarChar, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Last Name", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Last_Visit_Date", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Last Visit Date", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Room", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Room", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_State", System.Data.SqlDbType.NVarChar, 2, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "State", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Street", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Street", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Zip", System.Data.SqlDbType.NVarChar, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Zip", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_email", System.Data.SqlDbType.NVarChar, 30, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "email", System.Data.DataRowVersion.Original, Nothing))
        '
        'SqlDeleteCommand2
        '
        Me.SqlDeleteCommand2.CommandText = "DELETE FROM Guests WHERE (Phone = @Original_Phone) AND (City = @Original_City OR "& _
        "@Original_City IS NULL AND City IS NULL) AND ([First Name] = @Original_First_Na"& _
        "me OR @Original_First_Name IS NULL AND [First Name] IS NULL) AND ([Last Name] = "& _
        "@Original_Last_Name OR @Original_Last_Name IS NULL AND [Last Name] IS NULL) AND "& _
        "([Last Visit Date] = @Original_Last_Visit_Date OR @Original_Last_Visit_Date IS N"& _
        "ULL AND [Last Visit Date] IS NULL) AND (Room = @Original_Room OR @Original_Room "& _
        "IS NULL AND Room IS NULL) AND (State = @Original_State OR @Original_State IS NUL"& _
        "L AND State IS NULL) AND (Street = @Original_Street OR @Original_Street IS NULL "& _
        "AND Street IS NULL) AND (Zip = @Original_Zip OR @Original_Zip IS NULL AND Zip IS"& _
        " NULL) AND (email = @Original_email OR @Original_email IS NULL AND email IS NULL"& _
        ")"
        Me.SqlDeleteCommand2.Connection = Me.conCottages
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Phone", System.Data.SqlDbType.NVarChar, 12, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Phone", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_City", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "City", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_First_Name", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "First Name", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Last_Name", System.Data.SqlDbType.NVarChar, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Last Name", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Last_Visit_Date", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Last Visit Date", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Room", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Room", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_State", System.Data.SqlDbType.NVarChar, 2, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "State", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Street", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Street", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Zip", System.Data.SqlDbType.NVarChar, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Zip", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_email", System.Data.SqlDbType.NVarChar, 30, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "email", System.Data.DataRowVersion.Original, Nothing))
        '
        'daGuests
        '
        Me.daGuests.DeleteCommand = Me.SqlDeleteCommand2
        Me.daGuests.InsertCommand = Me.SqlInsertCommand2
        Me.daGuests.SelectCommand = Me.SqlSelectCommand2
        Me.daGuests.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Guests", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("Last Name", "Last Name"), New System.Data.Common.DataColumnMapping("First Name", "First Name"), New System.Data.Common.DataColumnMapping("Street", "Street"), New System.Data.Common.DataColumnMapping("City", "City"), New System.Data.Common.DataColumnMapping("State", "State"), New System.Data.Common.DataColumnMapping("Zip", "Zip"), New System.Data.Common.DataColumnMapping("Phone", "Phone"), New System.Data.Common.DataColumnMapping("email", "email"), New System.Data.Common.DataColumnMapping("Last Visit Date", "Last Visit Date"), New System.Data.Common.DataColumnMapping("Room", "Room")})})
        Me.daGuests.UpdateCommand = Me.SqlUpdateCommand2
        '
        'DsStatesGuests1
        '
        Me.DsStatesGuests1.DataSetName = "dsStatesGuests"
        Me.DsStatesGuests1.Locale = New System.Globalization.CultureInfo("en-US")
        CType(Me.DsStatesGuests1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
    Protected WithEvents SqlSelectCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlInsertCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlUpdateCommand1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlDeleteCommand1 As System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' conCottages takes its connection string from the app setting "conCottages.ConnectionString";
    ''' Fill opens and closes the connection itself when it is closed, so no page code opens it.
    ''' </summary>
    Protected WithEvents conCottages As System.Data.SqlClient.SqlConnection
    Protected WithEvents daStates As System.Data.SqlClient.SqlDataAdapter
    Protected WithEvents SqlSelectCommand2 As System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' Each item value in ddlState is used as a state code, compared against States.StateCode and
    ''' Guests.State in the change handler's filters.
    ''' </summary>
    Protected WithEvents ddlState As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SqlInsertCommand2 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlUpdateCommand2 As System.Data.SqlClient.SqlCommand
    Protected WithEvents SqlDeleteCommand2 As System.Data.SqlClient.SqlCommand
    Protected WithEvents daGuests As System.Data.SqlClient.SqlDataAdapter
    ''' <summary>
    ''' Both adapters fill this one typed DataSet: daStates into its States table and daGuests into
    ''' Guests, through their table mappings of "Table".
    ''' </summary>
    Protected WithEvents DsStatesGuests1 As Ch8_Two_Tables_Read_Only.dsStatesGuests
    Protected WithEvents dgGuests As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtStateCode As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Page_Init builds a new DsStatesGuests1 on every request, so its tables start empty and both
    ''' branches must fill it again before putting it in Session.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            daStates.Fill(DsStatesGuests1)
            daGuests.Fill(DsStatesGuests1)
            DataBind()
            'Store the DataSet in a session variable
            Session("StateGuest") = DsStatesGuests1
            ' SelectedIndexChanged fires only on a postback, so the first load calls the
            ' handler directly to fill the name and grid. It must follow DataBind and the
            ' Session store, because the handler reads both.
            ddlState_SelectedIndexChanged(sender, e)
        Else
            ' Load runs before the change handler, so this refill and store guarantee Session
            ' holds the DataSet when the handler reads it.
            daStates.Fill(DsStatesGuests1)
            daGuests.Fill(DsStatesGuests1)
            'Store the DataSet in a session variable
            Session("StateGuest") = DsStatesGuests1
        End If
    End Sub

    ''' <summary>
    ''' Reads the DataSet back from Session, filters States by the selected code to show the full
    ''' name, then filters Guests by the same code and binds the grid to that view.
    ''' </summary>
    Private Sub ddlState_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlState.SelectedIndexChanged
        'Creates new DataView
        Dim dvStates As New DataView
        Dim dvGuests As New DataView
        ' Typed as a plain DataSet, so tables are found by the names "States" and "Guests", which
        ' must match the adapters' table mappings.
        Dim dsStatesGuests As DataSet

        'Gets the DataSet from the Session variable
        dsStatesGuests = CType(Session("StateGuest"), DataSet)

        'Load dvStates with data
        With dvStates
            .Table = dsStatesGuests.Tables("States")
            ' Doubling single quotes keeps the code inside the filter's string literal. If no
            ' States row matches, dvStates(0) below throws.
            .RowFilter = "StateCode = '" & ddlState.SelectedItem.Value.Replace("'", "''") & "'"
        End With 'dvStates

        'Populate txtStateCode with first row results
        txtStateCode.Text = dvStates(0).Item("StateName").ToString()

        'Load dvGuests with data
        With dvGuests
            .Table = dsStatesGuests.Tables("Guests")
            ' Example: a selected value of NY gives the filter State = 'NY'; guests whose State is
            ' null or different are left out of the view.
            .RowFilter = "State = '" & ddlState.SelectedItem.Value.Replace("'", "''") & "'"
        End With 'dvGuests

        'Load and bind the DataGrid
        With dgGuests
            ' The grid is bound to the filtered view, so it only lists guests whose State
            ' equals the selected code.
            .DataSource = dvGuests
            ' The view is not kept anywhere, so each selection change rebuilds it from the Session
            ' copy before binding.
            .DataBind()
        End With 'dgGuests
    End Sub
End Class
