' Stands in for the host program's wind reader data: a typed DataSet with the wind readings (wR)
' and one row describing their units (wRs). Written by hand, with only the members callers use.

Namespace oziTarget

    Public Class windreader
        Inherits DataSet

        Private ReadOnly _wR As New wRDataTable
        Private ReadOnly _wRs As New wRsDataTable

        Public Sub New()
            DataSetName = "windreader"
            With Tables
                .Add(_wR)
                .Add(_wRs)
            End With
        End Sub

        Public ReadOnly Property wR As wRDataTable
            Get
                Return _wR
            End Get
        End Property

        Public ReadOnly Property wRs As wRsDataTable
            Get
                Return _wRs
            End Get
        End Property

        ''' <summary>Wind readings: altitude, direction and speed, with a colour code.</summary>
        Public Class wRDataTable
            Inherits DataTable

            Public Sub New()
                TableName = "wR"
                With Columns
                    .Add("Alt", GetType(Double))
                    .Add("Dir", GetType(Double))
                    .Add("Spd", GetType(Double))
                    .Add("Colour", GetType(String))
                End With
            End Sub

            Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
                Return New wRRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(wRRow)
            End Function
        End Class

        ''' <summary>The units of the readings in wR and whose they are.</summary>
        Public Class wRsDataTable
            Inherits DataTable

            Public Sub New()
                TableName = "wRs"
                With Columns
                    .Add("Id", GetType(String))
                    .Add("SpdUnits", GetType(String))
                    .Add("AltUnits", GetType(String))
                    .Add("DirToFrom", GetType(String))
                    .Add("DirMagTrue", GetType(String))
                    .Add("AglAmsl", GetType(String))
                End With
            End Sub

            Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
                Return New wRsRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(wRsRow)
            End Function
        End Class

        Public Class wRRow
            Inherits DataRow

            Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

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

            Public WriteOnly Property Colour As String
                Set(value As String)
                    Me("Colour") = value
                End Set
            End Property
        End Class

        Public Class wRsRow
            Inherits DataRow

            Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Public Property Id As String
                Get
                    Return CStr(Me("Id"))
                End Get
                Set(value As String)
                    Me("Id") = value
                End Set
            End Property

            Public Property SpdUnits As String
                Get
                    Return CStr(Me("SpdUnits"))
                End Get
                Set(value As String)
                    Me("SpdUnits") = value
                End Set
            End Property

            Public Property AltUnits As String
                Get
                    Return CStr(Me("AltUnits"))
                End Get
                Set(value As String)
                    Me("AltUnits") = value
                End Set
            End Property

            Public Property DirToFrom As String
                Get
                    Return CStr(Me("DirToFrom"))
                End Get
                Set(value As String)
                    Me("DirToFrom") = value
                End Set
            End Property

            Public Property DirMagTrue As String
                Get
                    Return CStr(Me("DirMagTrue"))
                End Get
                Set(value As String)
                    Me("DirMagTrue") = value
                End Set
            End Property

            Public Property AglAmsl As String
                Get
                    Return CStr(Me("AglAmsl"))
                End Get
                Set(value As String)
                    Me("AglAmsl") = value
                End Set
            End Property
        End Class

    End Class

End Namespace
