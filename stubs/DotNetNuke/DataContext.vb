' Stand-in for the CMS's data layer: one open MariaDB connection per context (MySqlConnector),
' mapping rows to the classes by their data-annotation attributes.

Namespace DotNetNuke.Data

    Public Interface IDataContext
        Inherits IDisposable
        Function GetRepository(Of T As Class)() As IRepository(Of T)
        Function ExecuteQuery(Of T As Class)(type As CommandType, sql As String, ParamArray args() As Object) As IEnumerable(Of T)
    End Interface

    Public Interface IRepository(Of T As Class)
        Function [Get]() As IEnumerable(Of T)
        Function [Get](Of TScope)(scopeValue As TScope) As IEnumerable(Of T)
        Function GetById(Of TProperty)(id As TProperty) As T
        Function GetById(Of TProperty, TScope)(id As TProperty, scopeValue As TScope) As T
        Sub Insert(item As T)
        Sub Update(item As T)
        Sub Delete(item As T)
        Sub Delete(sqlCondition As String, ParamArray args() As Object)
    End Interface

    Public Class DataContext
        Implements IDataContext

        Private ReadOnly _connection As MySqlConnection

        Private Sub New()
            _connection = New MySqlConnection(ConfigurationManager.ConnectionStrings("SiteSqlServer").ConnectionString)
            _connection.Open()
        End Sub

        Public Shared Function Instance() As IDataContext
            Return New DataContext()
        End Function

        Public Function GetRepository(Of T As Class)() As IRepository(Of T) Implements IDataContext.GetRepository
            Return New Repository(Of T)(_connection)
        End Function

        Public Function ExecuteQuery(Of T As Class)(type As CommandType, sql As String, ParamArray args() As Object) As IEnumerable(Of T) Implements IDataContext.ExecuteQuery
            Using cmd As New MySqlCommand(sql, _connection)
                If type = CommandType.StoredProcedure Then
                    cmd.CommandType = CommandType.StoredProcedure
                    For Each arg In If(args, New Object() {})
                        Dim p = TryCast(arg, IDataParameter)
                        ' This stub skips any argument that is not an IDataParameter, so a plain
                        ' value never reaches the procedure. DotNetNuke's data context passes such
                        ' values positionally as @0, @1 and so on.
                        If p IsNot Nothing Then cmd.Parameters.AddWithValue(p.ParameterName, If(p.Value, DBNull.Value))
                    Next
                    Return Repository(Of T).ReadAll(cmd)
                End If
                If Not sql.TrimStart().StartsWith("SELECT", StringComparison.OrdinalIgnoreCase) Then
                    cmd.CommandText = "SELECT * FROM " & Repository(Of T).Quote(Repository(Of T).Table) & " " & sql
                End If
                Repository(Of T).Bind(cmd, args)
                Return Repository(Of T).ReadAll(cmd)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _connection.Dispose()
        End Sub
    End Class

    Friend Class Repository(Of T As Class)
        Implements IRepository(Of T)

        Private ReadOnly _connection As MySqlConnection

        Public Sub New(connection As MySqlConnection)
            _connection = connection
        End Sub

        ' The mapping of T, read once per class.
        Friend Shared ReadOnly Table As String = If(GetType(T).GetCustomAttribute(Of TableNameAttribute)()?.TableName, GetType(T).Name)
        Private Shared ReadOnly Key As PrimaryKeyAttribute = GetType(T).GetCustomAttribute(Of PrimaryKeyAttribute)()

        Private Shared ReadOnly Property ScopeColumn As String
            Get
                Return GetType(T).GetCustomAttribute(Of ScopeAttribute)().ColumnName
            End Get
        End Property

        Private Shared ReadOnly Columns As PropertyInfo() = GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(
            Function(p) p.GetIndexParameters().Length = 0 AndAlso p.CanRead AndAlso
                        p.GetCustomAttribute(Of IgnoreColumnAttribute)() Is Nothing).ToArray()

        Private Shared Function KeyProperty() As PropertyInfo
            Return Columns.First(Function(p) String.Equals(p.Name, Key.ColumnName, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Shared Function Quote(name As String) As String
            Return "`" & name & "`"
        End Function

        Friend Shared Sub Bind(cmd As MySqlCommand, args() As Object)
            If args Is Nothing Then Return
            For i = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@" & i, If(args(i), DBNull.Value))
            Next
        End Sub

        Friend Shared Function ReadAll(cmd As MySqlCommand) As List(Of T)
            Dim rows As New List(Of T)
            Using reader = cmd.ExecuteReader()
                ' This stub reads every result set the command returns and merges their rows into
                ' one list. DotNetNuke's PetaPoco-based repository reads only the first result
                ' set.
                Do
                    While reader.Read()
                        Dim item = Activator.CreateInstance(Of T)()
                        For i = 0 To reader.FieldCount - 1
                            If Not reader.IsDBNull(i) Then SetMember(item, reader.GetName(i), reader.GetValue(i))
                        Next
                        rows.Add(item)
                    End While
                Loop While reader.NextResult()
            End Using
            Return rows
        End Function

        Private Shared Sub SetMember(item As T, name As String, value As Object)
            Const flags = BindingFlags.Instance Or BindingFlags.IgnoreCase
            Dim prop = GetType(T).GetProperty(name, flags Or BindingFlags.Public)
            If prop IsNot Nothing AndAlso prop.GetSetMethod() IsNot Nothing Then
                prop.SetValue(item, ToType(value, prop.PropertyType))
            ElseIf prop IsNot Nothing Then
                Dim field = GetType(T).GetField("_" & name, flags Or BindingFlags.NonPublic)
                If field IsNot Nothing Then field.SetValue(item, ToType(value, field.FieldType))
            End If
        End Sub

        Private Shared Function ToType(value As Object, type As Type) As Object
            type = If(Nullable.GetUnderlyingType(type), type)
            If type.IsInstanceOfType(value) Then Return value
            If type Is GetType(Guid) Then Return New Guid(value.ToString())
            Return CTypeDynamic(value, type)
        End Function

        Private Function Query(where As String, ParamArray args() As Object) As List(Of T)
            Using cmd As New MySqlCommand("SELECT * FROM " & Quote(Table) & where, _connection)
                Bind(cmd, args)
                Return ReadAll(cmd)
            End Using
        End Function

        Private Function Execute(sql As String, values As IEnumerable(Of Object)) As MySqlCommand
            Dim cmd As New MySqlCommand(sql, _connection)
            Bind(cmd, values.ToArray())
            cmd.ExecuteNonQuery()
            Return cmd
        End Function

        Public Function [Get]() As IEnumerable(Of T) Implements IRepository(Of T).Get
            Return Query("")
        End Function

        Public Function [Get](Of TScope)(scopeValue As TScope) As IEnumerable(Of T) Implements IRepository(Of T).Get
            Return Query(" WHERE " & Quote(ScopeColumn) & " = @0", scopeValue)
        End Function

        Public Function GetById(Of TProperty)(id As TProperty) As T Implements IRepository(Of T).GetById
            Return Query(" WHERE " & Quote(Key.ColumnName) & " = @0", id).FirstOrDefault()
        End Function

        Public Function GetById(Of TProperty, TScope)(id As TProperty, scopeValue As TScope) As T Implements IRepository(Of T).GetById
            Return Query(" WHERE " & Quote(Key.ColumnName) & " = @0 AND " & Quote(ScopeColumn) & " = @1", id, scopeValue).FirstOrDefault()
        End Function

        Public Sub Insert(item As T) Implements IRepository(Of T).Insert
            Dim cols = Columns.Where(Function(p) Not (Key.AutoIncrement AndAlso p.Name.Equals(Key.ColumnName, StringComparison.OrdinalIgnoreCase))).ToArray()
            Dim sql = "INSERT INTO " & Quote(Table) & " (" & String.Join(", ", cols.Select(Function(p) Quote(p.Name))) &
                      ") VALUES (" & String.Join(", ", cols.Select(Function(p, i) "@" & i)) & ")"
            Using cmd = Execute(sql, cols.Select(Function(p) p.GetValue(item)))
                If Key.AutoIncrement Then KeyProperty().SetValue(item, ToType(cmd.LastInsertedId, KeyProperty().PropertyType))
            End Using
        End Sub

        Public Sub Update(item As T) Implements IRepository(Of T).Update
            Dim cols = Columns.Where(Function(p) Not p.Name.Equals(Key.ColumnName, StringComparison.OrdinalIgnoreCase)).ToArray()
            Dim sql = "UPDATE " & Quote(Table) & " SET " & String.Join(", ", cols.Select(Function(p, i) Quote(p.Name) & " = @" & i)) &
                      " WHERE " & Quote(Key.ColumnName) & " = @" & cols.Length
            Execute(sql, cols.Select(Function(p) p.GetValue(item)).Concat({KeyProperty().GetValue(item)})).Dispose()
        End Sub

        Public Sub Delete(item As T) Implements IRepository(Of T).Delete
            Execute("DELETE FROM " & Quote(Table) & " WHERE " & Quote(Key.ColumnName) & " = @0", {KeyProperty().GetValue(item)}).Dispose()
        End Sub

        Public Sub Delete(sqlCondition As String, ParamArray args() As Object) Implements IRepository(Of T).Delete
            Execute("DELETE FROM " & Quote(Table) & " " & sqlCondition, If(args, New Object() {})).Dispose()
        End Sub
    End Class

End Namespace
