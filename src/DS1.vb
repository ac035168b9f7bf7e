''' <summary>
''' Typed DataSet of the tracking session: DT1 holds the downloaded points, teamDT the team
''' members, TeamWinds the team's winds.
''' </summary>
Public Class DS1
    Inherits DataSet

    Private tableDT1 As DT1DataTable
    Private tableteamDT As teamDTDataTable
    ''' <summary>
    ''' Unlike the other two tables, this one is created here with no columns and no typed subclass.
    ''' </summary>
    Private tableTeamWinds As DataTable

    ''' <summary>
    ''' Each table gets a distinct name: DT1, teamDT and TeamWinds. A DataSet will not hold two
    ''' tables with the same name, and a table can belong to only one DataSet, so each instance is
    ''' created fresh.
    ''' </summary>
    Public Sub New()
        DataSetName = "DS1"
        tableDT1 = New DT1DataTable()
        tableteamDT = New teamDTDataTable()
        tableTeamWinds = New DataTable("TeamWinds")
        Tables.Add(tableDT1)
        Tables.Add(tableteamDT)
        Tables.Add(tableTeamWinds)
    End Sub

    Public ReadOnly Property DT1 As DT1DataTable
        Get
            Return tableDT1
        End Get
    End Property

    Public ReadOnly Property teamDT As teamDTDataTable
        Get
            Return tableteamDT
        End Get
    End Property

    Public ReadOnly Property TeamWinds As DataTable
        Get
            Return tableTeamWinds
        End Get
    End Property

    ''' <summary>
    ''' One row a downloaded point. R is the server's point id; the other values are kept as the
    ''' server sent them, TS as an ISO 8601 UTC time.
    ''' </summary>
    Public Class DT1DataTable
        Inherits DataTable

        Public Sub New()
            TableName = "DT1"
            Columns.Add("ID", GetType(String))
            Columns.Add("TS", GetType(String))
            Columns.Add("R", GetType(Integer))
            ' The fourteen remaining fields are all strings, so each value is stored exactly as
            ' received, and any parsing is left to whoever reads the row.
            For Each name As String In New String() {"lat", "lon", "alt", "dir", "spd", "wp", "wlat", "wlon", "wdtg", "wbrg", "wete", "fwalt", "fwdir", "fwspd"}
                Columns.Add(name, GetType(String))
            Next
        End Sub

        ''' <summary>
        ''' Rows.Count also counts rows marked Deleted until AcceptChanges runs, so this can exceed
        ''' the number of live rows.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Clone and Copy create their new table through CreateInstance. Without this override, a
        ''' copy would be a plain DataTable instead of a DT1DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New DT1DataTable()
        End Function
    End Class

    ''' <summary>
    ''' The team list. A row added blank reads as empty text, False, width 2, red track, black on
    ''' yellow dot of size 6, and no key.
    ''' </summary>
    Public Class teamDTDataTable
        Inherits DataTable

        Public Sub New()
            TableName = "teamDT"
            ' Ids start at 1 and rise by the default step of 1, so the first three blank rows get
            ' 1, 2 and 3.
            With Columns.Add("Id", GetType(Integer))
                .AutoIncrement = True
                .AutoIncrementSeed = 1
            End With
            Columns.Add("PID", GetType(String)).DefaultValue = ""
            Columns.Add("pilot", GetType(String)).DefaultValue = ""
            Columns.Add("PC", GetType(Boolean)).DefaultValue = False
            Columns.Add("retrieve", GetType(Boolean)).DefaultValue = False
            Columns.Add("trk", GetType(Boolean)).DefaultValue = False
            Columns.Add("width", GetType(Integer)).DefaultValue = 2
            Columns.Add("button", GetType(Boolean)).DefaultValue = False
            Columns.Add("Key", GetType(String))
            ' Colours are stored as ARGB integers from ToArgb. Color.FromArgb turns a stored value
            ' back into a Color.
            Columns.Add("colour", GetType(Integer)).DefaultValue = Color.Red.ToArgb
            Columns.Add("BG", GetType(Integer)).DefaultValue = Color.Yellow.ToArgb
            Columns.Add("FG", GetType(Integer)).DefaultValue = Color.Black.ToArgb
            Columns.Add("Size", GetType(Integer)).DefaultValue = 6
        End Sub

        Protected Overrides Function CreateInstance() As DataTable
            Return New teamDTDataTable()
        End Function

        ''' <summary>
        ''' Rows the table creates, whether through NewRow or while loading, come out as teamDTRow.
        ''' That makes casting them to teamDTRow valid, which the typed properties rely on.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New teamDTRow(builder)
        End Function

        ''' <summary>
        ''' Arrays of rows that the table builds itself, such as the results of Select, then hold
        ''' teamDTRow.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(teamDTRow)
        End Function

        ''' <summary>
        ''' This lets For Each walk the table's rows directly. Each item arrives as Object, and the
        ''' Rows collection must not change while the loop runs.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator
            Return Rows.GetEnumerator()
        End Function
    End Class

    Public Class teamDTRow
        Inherits DataRow

        ''' <summary>
        ''' Only a DataRowBuilder supplied by the table can reach this constructor, so new rows come
        ''' from NewRow.
        ''' </summary>
        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public ReadOnly Property Id As Integer
            Get
                Return CInt(Me("Id"))
            End Get
        End Property

        ''' <summary>
        ''' PID is the only property with a setter; the other columns are changed through the row
        ''' indexer.
        ''' </summary>
        Public Property PID As String
            Get
                Return CStr(Me("PID"))
            End Get
            Set(value As String)
                Me("PID") = value
            End Set
        End Property

        ''' <summary>
        ''' These getters convert with CStr, CBool or CInt. Blank rows read their column defaults,
        ''' but a cell holding DBNull makes the conversion throw.
        ''' </summary>
        Public ReadOnly Property pilot As String
            Get
                Return CStr(Me("pilot"))
            End Get
        End Property

        Public ReadOnly Property PC As Boolean
            Get
                Return CBool(Me("PC"))
            End Get
        End Property

        Public ReadOnly Property retrieve As Boolean
            Get
                Return CBool(Me("retrieve"))
            End Get
        End Property

        Public ReadOnly Property trk As Boolean
            Get
                Return CBool(Me("trk"))
            End Get
        End Property

        Public ReadOnly Property width As Integer
            Get
                Return CInt(Me("width"))
            End Get
        End Property

        Public ReadOnly Property button As Boolean
            Get
                Return CBool(Me("button"))
            End Get
        End Property

        ''' <summary>
        ''' Key has no default value, so a blank row holds DBNull here and this getter throws on it.
        ''' Check IsKeyNull first.
        ''' </summary>
        Public ReadOnly Property Key As String
            Get
                Return CStr(Me("Key"))
            End Get
        End Property

        Public Function IsKeyNull() As Boolean
            Return IsNull("Key")
        End Function

        Public ReadOnly Property colour As Integer
            Get
                Return CInt(Me("colour"))
            End Get
        End Property

        Public ReadOnly Property BG As Integer
            Get
                Return CInt(Me("BG"))
            End Get
        End Property

        Public ReadOnly Property FG As Integer
            Get
                Return CInt(Me("FG"))
            End Get
        End Property

        Public ReadOnly Property Size As Integer
            Get
                Return CInt(Me("Size"))
            End Get
        End Property
    End Class

End Class
