''' <summary>
''' Typed DataSet of the team's flight winds: table wR, one reading an altitude.
''' </summary>
Public Class Windreading
    Inherits DataSet

    ''' <summary>
    ''' Created once in the constructor, so the wR property always returns this same instance rather
    ''' than a new table.
    ''' </summary>
    Private tablewR As wRDataTable

    Public Sub New()
        DataSetName = "Windreading"
        tablewR = New wRDataTable()
        ' Adding the table to Tables lets DataSet operations such as Clear, Copy and XML reading
        ' and writing include wR.
        Tables.Add(tablewR)
    End Sub

    Public ReadOnly Property wR As wRDataTable
        Get
            Return tablewR
        End Get
    End Property

    ''' <summary>
    ''' Alt, Dir and Spd are all Double columns with no key or unique constraint, so nothing stops
    ''' two rows sharing an altitude.
    ''' </summary>
    Public Class wRDataTable
        Inherits DataTable

        Public Sub New()
            TableName = "wR"
            Columns.Add("Alt", GetType(Double))
            Columns.Add("Dir", GetType(Double))
            Columns.Add("Spd", GetType(Double))
        End Sub

        ''' <summary>
        ''' DataTable.Clone and Copy build their result through CreateInstance, so the copy stays a
        ''' wRDataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New wRDataTable()
        End Function

        ''' <summary>
        ''' NewRow builds rows here, so each new row is a wRRow and can take the typed setters
        ''' below.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New wRRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(wRRow)
        End Function
    End Class

    Public Class wRRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' The setters are write-only, so a value is read back through the column name, for example
        ''' row("Alt").
        ''' </summary>
        Public WriteOnly Property Alt As Double
            Set(value As Double)
                Me("Alt") = value
            End Set
        End Property

        Public WriteOnly Property Dir As Double
            Set(value As Double)
                Me("Dir") = value
            End Set
        End Property

        Public WriteOnly Property Spd As Double
            Set(value As Double)
                Me("Spd") = value
            End Set
        End Property
    End Class

End Class
