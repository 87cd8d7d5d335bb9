''' <summary>
''' The saved selections: table Groups holds the group names and table GroupFileExt the file
''' types of each group. Both tables make typed rows.
''' </summary>
Public Class DataSet1
    Inherits DataSet

    ''' <summary>
    ''' Both tables are created with the data set, so the Groups and GroupFileExt properties never
    ''' return Nothing.
    ''' </summary>
    Private m_Groups As New GroupsDataTable
    Private m_GroupFileExt As New GroupFileExtDataTable

    Public Sub New()
        Me.DataSetName = "DataSet1"
        ' Both tables must be in this data set before the relation is added, because the relation
        ' joins a column of each.
        Me.Tables.Add(m_Groups)
        Me.Tables.Add(m_GroupFileExt)
        ' Without a foreign key constraint: Mono's ReadXml fails on the keyref that one writes.
        Me.Relations.Add("Groups_GroupFileExt", m_Groups.Columns("GroupName"), m_GroupFileExt.Columns("GroupName"), False)
    End Sub

    Public ReadOnly Property Groups() As GroupsDataTable
        Get
            Return m_Groups
        End Get
    End Property

    Public ReadOnly Property GroupFileExt() As GroupFileExtDataTable
        Get
            Return m_GroupFileExt
        End Get
    End Property

    Public Class GroupsDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("Groups")
            ' Columns.Add returns the new column, so GroupName is created here and made the only
            ' key. A duplicate name in Rows.Add throws a ConstraintException, and Rows.Find
            ' depends on this key.
            Me.PrimaryKey = New DataColumn() {Me.Columns.Add("GroupName", GetType(String))}
        End Sub

        Public Function FindByGroupName(ByVal piGroupName As String) As GroupsRow
            ' Rows.Find gives Nothing when no row has the name, and CType passes that Nothing on
            ' without failing.
            Return CType(Me.Rows.Find(piGroupName), GroupsRow)
        End Function

        Public Function AddGroupsRow(ByVal piGroupName As String) As GroupsRow
            ' NewRow goes through NewRowFromBuilder, so the row is already a GroupsRow and the
            ' cast holds. The row stays detached until Rows.Add.
            Dim liRow As GroupsRow = CType(Me.NewRow(), GroupsRow)
            liRow.GroupName = piGroupName
            Me.Rows.Add(liRow)
            Return liRow
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(GroupsRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New GroupsRow(builder)
        End Function

    End Class

    Public Class GroupFileExtDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("GroupFileExt")
            ' The key is the pair GroupName and FileExt. A group may hold many types, and a type
            ' may belong to many groups, but adding the same pair twice throws.
            Me.PrimaryKey = New DataColumn() { _
                Me.Columns.Add("GroupName", GetType(String)), _
                Me.Columns.Add("FileExt", GetType(String))}
        End Sub

        Public Function FindByGroupNameFileExt(ByVal piGroupName As String, ByVal piFileExt As String) As GroupFileExtRow
            ' The values are matched in key order, group name first.
            Return CType(Me.Rows.Find(New Object() {piGroupName, piFileExt}), GroupFileExtRow)
        End Function

        Public Function AddGroupFileExtRow(ByVal piGroup As GroupsRow, ByVal piFileExt As String) As GroupFileExtRow
            Dim liRow As GroupFileExtRow = CType(Me.NewRow(), GroupFileExtRow)
            ' Only the parent's name is copied; the relation links the two tables by equal
            ' GroupName values.
            liRow("GroupName") = piGroup.GroupName
            liRow("FileExt") = piFileExt
            Me.Rows.Add(liRow)
            Return liRow
        End Function

        ''' <summary>
        ''' Together with NewRowFromBuilder, this makes every row the table creates, whether by
        ''' NewRow or while reading XML, a GroupFileExtRow.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(GroupFileExtRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New GroupFileExtRow(builder)
        End Function

    End Class

    Public Class GroupsRow
        Inherits DataRow

        Friend Sub New(ByVal piBuilder As DataRowBuilder)
            MyBase.New(piBuilder)
        End Sub

        Public Property GroupName() As String
            Get
                ' A row with no GroupName holds DBNull, and CStr throws an InvalidCastException on
                ' DBNull.
                Return CStr(Me("GroupName"))
            End Get
            Set(ByVal value As String)
                Me("GroupName") = value
            End Set
        End Property

    End Class

    Public Class GroupFileExtRow
        Inherits DataRow

        ''' <summary>
        ''' The constructor is Friend, so rows come only from the table's NewRowFromBuilder. The row
        ''' has no typed properties, so its columns are read by name.
        ''' </summary>
        Friend Sub New(ByVal piBuilder As DataRowBuilder)
            MyBase.New(piBuilder)
        End Sub

    End Class

End Class
