' Stand-in for the ADO Recordset of SQL Server (CreateObject("ADODB.Recordset")), over the rows that the
' stand-in Connection reads from PostgreSQL. As in ADO: a statement that gives no rows leaves it closed;
' an empty result has BOF and EOF; NULL is DBNull; reading a field at EOF raises an error.
Public Class Recordset
    Private rows As List(Of Object())
    Private names() As String
    Private position As Integer
    Private current As Fields

    Public Sub Open(ByVal Source As Object, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As Object = Nothing, Optional ByVal LockType As Object = Nothing, Optional ByVal Options As Object = Nothing)
        If rows IsNot Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
        rows = DirectCast(ActiveConnection, Connection).Run(CStr(Source), names)
        position = 0
        current = New Fields(Me)
    End Sub

    ''' <summary>
    ''' Close on a recordset that is already closed does nothing here, whereas ADO raises "Operation
    ''' is not allowed when the object is closed".
    ''' </summary>
    Public Sub Close()
        rows = Nothing
    End Sub

    ''' <summary>1 (adStateOpen) while rows are held, else 0.</summary>
    Public ReadOnly Property State As Integer
        Get
            Return If(rows Is Nothing, 0, 1)
        End Get
    End Property

    Public ReadOnly Property BOF As Boolean
        Get
            Return Opened.Count = 0
        End Get
    End Property

    Public ReadOnly Property EOF As Boolean
        Get
            Return position >= Opened.Count
        End Get
    End Property

    Public Sub MoveNext()
        If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
        position += 1
    End Sub

    Public ReadOnly Property Fields As Fields
        Get
            Opened()
            Return current
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            Return Fields(Index)
        End Get
    End Property

    Private Function Opened() As List(Of Object())
        If rows Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        Return rows
    End Function

    Friend Function ColumnNames() As String()
        Return names
    End Function

    Friend Function Value(ByVal column As Integer) As Object
        If position >= Opened.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
        Return rows(position)(column)
    End Function
End Class

Public Class Fields
    Private ReadOnly owner As Recordset

    Friend Sub New(ByVal owner As Recordset)
        Me.owner = owner
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return owner.ColumnNames().Length
        End Get
    End Property

    ''' <summary>By position, or by column name in any case.</summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            Dim names() As String = owner.ColumnNames()
            If TypeOf Index Is String Then
                Index = Array.FindIndex(names, Function(n) String.Equals(n, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If CInt(Index) < 0 Then Throw New IndexOutOfRangeException("Item cannot be found in the collection.")
            End If
            Return New Field(owner, names(CInt(Index)), CInt(Index))
        End Get
    End Property
End Class

Public Class Field
    Private ReadOnly owner As Recordset
    Private ReadOnly column As Integer
    Public ReadOnly Name As String

    Friend Sub New(ByVal owner As Recordset, ByVal name As String, ByVal column As Integer)
        Me.owner = owner
        Me.Name = name
        Me.column = column
    End Sub

    ''' <summary>
    ''' Value is read-only here; ADO's Field.Value can also be written.
    ''' </summary>
    Public ReadOnly Property Value As Object
        Get
            Return owner.Value(column)
        End Get
    End Property
End Class
