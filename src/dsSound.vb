' The sound list behind the grid: a DataSet with one table, Sound, whose XML is an .st2 file.
' Columns keep this order: InteractivePlay reads them by position.
Public Class dsSound
    Inherits DataSet

    ''' <summary>
    ''' The set's only table, added to Tables in the constructor so the set's ReadXml and WriteXml
    ''' read and write its rows under the name Sound.
    ''' </summary>
    Public ReadOnly Sound As New SoundDataTable

    Public Sub New()
        ' The set's name becomes the root element of the XML it writes, so every saved .st2 file
        ' holds a "<dsSound" element.
        MyBase.New("dsSound")
        Me.Tables.Add(Me.Sound)
    End Sub

    Public Class SoundDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("Sound")
            ' Columns are added in this order: Name, StartSelection, EndSelection, VolumeMax,
            ' Frequency, Path. AddSoundRow and Rows.Add with an object array fill them by this
            ' position.
            Me.Columns.Add("Name", GetType(String))
            Me.Columns.Add("StartSelection", GetType(Double))
            Me.Columns.Add("EndSelection", GetType(Double))
            Me.Columns.Add("VolumeMax", GetType(Integer))
            Me.Columns.Add("Frequency", GetType(Integer))
            Me.Columns.Add("Path", GetType(String))
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The cast holds because NewRowFromBuilder makes every row of this table a SoundRow; an
        ''' index out of range throws just as Rows(index) does.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As SoundRow
            Get
                Return CType(Me.Rows(index), SoundRow)
            End Get
        End Property

        ''' <summary>
        ''' Values go in by position, so the argument order must stay the same as the column order
        ''' set in New.
        ''' </summary>
        Public Sub AddSoundRow(ByVal Name As String, ByVal StartSelection As Double, ByVal EndSelection As Double, ByVal VolumeMax As Integer, ByVal Frequency As Integer, ByVal Path As String)
            Me.Rows.Add(Name, StartSelection, EndSelection, VolumeMax, Frequency, Path)
        End Sub

        ''' <summary>
        ''' GetRowType and NewRowFromBuilder together make NewRow, Rows.Add and ReadXml build
        ''' SoundRow objects instead of plain DataRows.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(SoundRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New SoundRow(builder)
        End Function
    End Class

    Public Class SoundRow
        Inherits DataRow

        ''' <summary>
        ''' Friend, so rows are made only through the table's NewRowFromBuilder.
        ''' </summary>
        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property StartSelection() As Double
            Get
                ' The cell is converted to Double on return, so a row whose cell holds DBNull
                ' makes this getter throw.
                Return Me("StartSelection")
            End Get
            Set(ByVal value As Double)
                Me("StartSelection") = value
            End Set
        End Property

        Public Property EndSelection() As Double
            Get
                Return Me("EndSelection")
            End Get
            Set(ByVal value As Double)
                Me("EndSelection") = value
            End Set
        End Property

        Public Property VolumeMax() As Integer
            Get
                ' As with the selection, a DBNull cell makes the conversion to Integer throw.
                Return Me("VolumeMax")
            End Get
            Set(ByVal value As Integer)
                Me("VolumeMax") = value
            End Set
        End Property

        Public Property Frequency() As Integer
            Get
                Return Me("Frequency")
            End Get
            Set(ByVal value As Integer)
                Me("Frequency") = value
            End Set
        End Property

        Public Property Path() As String
            Get
                Return Me("Path")
            End Get
            Set(ByVal value As String)
                Me("Path") = value
            End Set
        End Property
    End Class

End Class
