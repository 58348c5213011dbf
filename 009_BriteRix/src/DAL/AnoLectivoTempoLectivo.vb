' Maps the D_AnoLectivoTempoLectivo table (an auto-increment key, integer FK_AnoLectivo and Tempo,
' and text HoraInicio and HoraTermo) onto a SubSonic ActiveRecord class plus a typed list.
' GetTableSchema builds the table schema once, on first use, and registers it with the
' SubSonicProvider. The constructors, Schema, CreateQuery and the column accessors all go through
' that shared schema. Properties read and write values by the names in the Columns structure;
' nullable integers read as 0, with a separate HasValue flag. The list's Filter prunes loaded
' items in memory against the Where conditions added to it.
Imports System
Imports System.Xml.Serialization
Imports BriteRix.DAL
Imports SubSonic
Imports SubSonic.Utilities

Namespace DAL
''' <summary>
''' Strongly-typed collection for the AnoLectivoTempoLectivo class.
''' </summary>
<Serializable()> _
Public Class AnoLectivoTempoLectivoCollection
    Inherits ActiveList(Of AnoLectivoTempoLectivo, AnoLectivoTempoLectivoCollection)
    
    ''' <summary>
    ''' Works only on items already loaded, not on the database. Each item is checked against every
    ''' Where in wheres and is removed at the first condition it fails. Only Equals comparisons can
    ''' remove an item; any other comparison leaves it in place. The same list instance is returned.
    ''' </summary>
    Public Function Filter() As AnoLectivoTempoLectivoCollection
        ' Walks from the end so that Remove does not shift items not yet visited. With 3 items,
        ' removing index 2 leaves indices 1 and 0 where they were.
        for i as Integer = Me.Count - 1 to 0 step -1
            Dim item as AnoLectivoTempoLectivo = Me(i)
            For each w as Where in wheres
                Dim bRemove As Boolean = false
                ' The Where column name is used as a property name of the item, ignoring case, so
                ' database column names such as "FK_AnoLectivo" also match.
                Dim pi As System.Reflection.PropertyInfo  = item.GetType().GetProperty(w.ColumnName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                if (pi.CanRead) Then 
                    Dim val As Object = pi.GetValue(item, Nothing)
                    Select Case w.Comparison
	                    Case Comparison.Equals
		                    ' Object.Equals treats two Nothing values as equal and also compares
		                    ' types. A boxed Integer 5 therefore does not match a Long 5
		                    ' parameter, and that item is removed.
		                    If Not Object.Equals(val, w.ParameterValue) Then
                                bRemove = true
    	                    End If
                    End Select
                End If
                If bRemove Then
                    Me.Remove(item)
                    ' Stops checking further conditions once the item is gone, so each item is
                    ' removed at most once.
                    Exit For
                End If
            Next
        Next
        Return Me
    End Function
    
End Class

''' <summary>
''' This is an ActiveRecord class which wraps the D_AnoLectivoTempoLectivo table.
''' </summary>
<Serializable()> _
Public Class AnoLectivoTempoLectivo
    Inherits ActiveRecord(Of AnoLectivoTempoLectivo)
    
    #Region ".ctors and Default Settings"
    
    ''' <summary>
    ''' Makes sure the schema exists, applies SetDefaults, and marks the record new so that Save
    ''' inserts it.
    ''' </summary>
    Public Sub New()
      SetSQLProps
      InitSetDefaults
      MarkNew()
    End Sub
    
	''' <summary>
	''' Unlike New(), this skips SetDefaults. Column defaults come from the database only when
	''' useDatabaseDefaults is True.
	''' </summary>
	Public Sub New(useDatabaseDefaults As Boolean)
		SetSQLProps
        if (useDatabaseDefaults) then
            ForceDefaults()
        End If
		MarkNew()
	End Sub
	
	Private Sub InitSetDefaults()
		SetDefaults
	End Sub
	
    ''' <summary>
    ''' Loads the row whose primary key equals keyID. SetDefaults runs before the load.
    ''' </summary>
    Public Sub New(keyID As Object)
        SetSQLProps
		InitSetDefaults
        LoadByKey(keyID)
    End Sub
	 
    ''' <summary>
    ''' Loads by matching columnName against columnValue instead of by the key.
    ''' </summary>
    Public Sub New(columnName As String, columnValue As Object)
        SetSQLProps
        InitSetDefaults
        LoadByParam(columnName,columnValue)
    End Sub
    
    ''' <summary>
    ''' Every constructor calls this first, so the shared schema exists before any column value is
    ''' set or read.
    ''' </summary>
    Protected Shared Sub SetSQLProps()
        GetTableSchema()
    End Sub
    
    #End Region
    
    #Region "Schema Accessor"
    
    Public Shared ReadOnly Property Schema() As TableSchema.Table
        Get
            ' Builds the schema lazily for callers that reach it before any instance is
            ' constructed, such as the queries in the controller.
            If BaseSchema Is Nothing Then
                SetSQLProps
            End If
            Return BaseSchema
        End Get
    End Property
    
    Private Shared Sub GetTableSchema()
        ' IsSchemaInitialized guards the build, so the column list is created once per type.
        If Not IsSchemaInitialized
            'Schema declaration
            Dim schema As TableSchema.Table = New TableSchema.Table("D_AnoLectivoTempoLectivo", TableType.Table, DataService.GetInstance("SubSonicProvider"))
            schema.Columns = New TableSchema.TableColumnCollection()
            schema.SchemaName = "dbo"
	        'columns
            
            Dim colvarPKAnoLectivoTempoLectivo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' Auto-increment primary key. Insert leaves it unset and the database assigns it.
            colvarPKAnoLectivoTempoLectivo.ColumnName = "PK_AnoLectivoTempoLectivo"
            colvarPKAnoLectivoTempoLectivo.DataType = DbType.Int32
			colvarPKAnoLectivoTempoLectivo.MaxLength = 0
			colvarPKAnoLectivoTempoLectivo.AutoIncrement = True
			colvarPKAnoLectivoTempoLectivo.IsNullable = False
			colvarPKAnoLectivoTempoLectivo.IsPrimaryKey = True
			colvarPKAnoLectivoTempoLectivo.IsForeignKey = false
			colvarPKAnoLectivoTempoLectivo.IsReadOnly = false
            
            ' The Add order fixes the indices the Column accessors use: PK 0, FK_AnoLectivo 1,
            ' Tempo 2, HoraInicio 3, HoraTermo 4. Reordering these Add calls changes what those
            ' accessors return.
            schema.Columns.Add(colvarPKAnoLectivoTempoLectivo)
            
            Dim colvarFKAnoLectivo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFKAnoLectivo.ColumnName = "FK_AnoLectivo"
            colvarFKAnoLectivo.DataType = DbType.Int32
			colvarFKAnoLectivo.MaxLength = 0
			colvarFKAnoLectivo.AutoIncrement = False
			' Nullable in the table; the Fk_AnoLectivo property reads NULL as 0.
			colvarFKAnoLectivo.IsNullable = True
			colvarFKAnoLectivo.IsPrimaryKey = false
			colvarFKAnoLectivo.IsForeignKey = false
			colvarFKAnoLectivo.IsReadOnly = false
            
            schema.Columns.Add(colvarFKAnoLectivo)
            
            Dim colvarTempo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTempo.ColumnName = "Tempo"
            colvarTempo.DataType = DbType.Int32
			colvarTempo.MaxLength = 0
			colvarTempo.AutoIncrement = False
			colvarTempo.IsNullable = True
			colvarTempo.IsPrimaryKey = false
			colvarTempo.IsForeignKey = false
			colvarTempo.IsReadOnly = false
            
            schema.Columns.Add(colvarTempo)
            
            Dim colvarHoraInicio As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarHoraInicio.ColumnName = "HoraInicio"
            ' Stored as text of up to 50 characters rather than as a time type, so no time format
            ' is enforced here.
            colvarHoraInicio.DataType = DbType.AnsiString
			colvarHoraInicio.MaxLength = 50
			colvarHoraInicio.AutoIncrement = False
			colvarHoraInicio.IsNullable = True
			colvarHoraInicio.IsPrimaryKey = false
			colvarHoraInicio.IsForeignKey = false
			colvarHoraInicio.IsReadOnly = false
            
            schema.Columns.Add(colvarHoraInicio)
            
            Dim colvarHoraTermo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarHoraTermo.ColumnName = "HoraTermo"
            colvarHoraTermo.DataType = DbType.AnsiString
			colvarHoraTermo.MaxLength = 50
			colvarHoraTermo.AutoIncrement = False
			colvarHoraTermo.IsNullable = True
			colvarHoraTermo.IsPrimaryKey = false
			colvarHoraTermo.IsForeignKey = false
			colvarHoraTermo.IsReadOnly = false
            
            schema.Columns.Add(colvarHoraTermo)
            
            ' Assigned before registration, so Schema returns this table even while the provider
            ' is still loading.
            BaseSchema = schema
            'add this schema to the provider
            '
            'do this so we can query the schema before its fully loaded
            'It is ok to re-add a schema so no need to check for its existence
            DataService.Providers("SubSonicProvider").AddSchema("D_AnoLectivoTempoLectivo",schema)
         End If
    End Sub
    
    #End Region
    
    #Region "Query Accessor"
	Public Shared Function CreateQuery() As Query
		Return New Query(Schema)
	End Function
	#End Region
	
    #Region "Columns Struct"
    Public Structure Columns
	   
	   ''' <summary>
	   ''' A Visual Basic Structure must have at least one instance member. x exists only for that;
	   ''' the shared fields hold the column names.
	   ''' </summary>
	   Dim x as Integer
	   
        Public Shared Pk_AnoLectivoTempoLectivo As String = "PK_AnoLectivoTempoLectivo"
        Public Shared Fk_AnoLectivo As String = "FK_AnoLectivo"
        Public Shared Tempo As String = "Tempo"
        Public Shared HoraInicio As String = "HoraInicio"
        Public Shared HoraTermo As String = "HoraTermo"
        
    End Structure
    #End Region
    
    #Region "Properties"
     
    <XmlAttribute("Pk_AnoLectivoTempoLectivo")> _
    Public Property Pk_AnoLectivoTempoLectivo As Integer
        Get
            ' Reads through the base class by column name; Columns supplies the exact names used
            ' in the schema.
            Return GetColumnValue(Of Integer)(Columns.Pk_AnoLectivoTempoLectivo)
        End Get
        Set
            SetColumnValue(Columns.Pk_AnoLectivoTempoLectivo, Value)
        End Set
    End Property
      
    <XmlAttribute("Fk_AnoLectivo")> _
    Public Property Fk_AnoLectivo As Integer
        Get
            ' A NULL column reads as 0, so 0 here cannot tell NULL from a stored 0. Check
            ' Fk_AnoLectivoHasValue when that matters.
            Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoLectivo)
            If Not result.HasValue Then
                Return 0
            End If
            Return result.Value
        End Get
        Set
            ' Assigning any Integer stores a value. The only way to write NULL is to set
            ' Fk_AnoLectivoHasValue = False.
            SetColumnValue(Columns.Fk_AnoLectivo, Value)
        End Set
    End Property
	<XmlIgnore()> _
    Public Property Fk_AnoLectivoHasValue As Boolean
        Get
            If Me.GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoLectivo) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set
            Dim temp as Nullable(Of Integer) = Me.GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoLectivo)
            ' False clears the column to NULL. True stores 0 only if the column was NULL, so an
            ' existing value such as 7 is kept.
            If Not value Then
                SetColumnValue(Columns.Fk_AnoLectivo, Nothing)
            Else
                If (Value and Not temp.HasValue) Then 
                    SetColumnValue(Columns.Fk_AnoLectivo, 0)
                End If
            End If
        End Set
    End Property
      
    <XmlAttribute("Tempo")> _
    Public Property Tempo As Integer
        Get
            ' Same NULL-to-0 rule as Fk_AnoLectivo; TempoHasValue tells the two cases apart.
            Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo)
            If Not result.HasValue Then
                Return 0
            End If
            Return result.Value
        End Get
        Set
            SetColumnValue(Columns.Tempo, Value)
        End Set
    End Property
	<XmlIgnore()> _
    Public Property TempoHasValue As Boolean
        Get
            If Me.GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set
            Dim temp as Nullable(Of Integer) = Me.GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo)
            ' Example: with Tempo NULL, setting True gives 0; with Tempo 4, True leaves 4; False
            ' gives NULL in either case.
            If Not value Then
                SetColumnValue(Columns.Tempo, Nothing)
            Else
                If (Value and Not temp.HasValue) Then 
                    SetColumnValue(Columns.Tempo, 0)
                End If
            End If
        End Set
    End Property
      
    <XmlAttribute("HoraInicio")> _
    Public Property HoraInicio As String
        Get
            ' Returns whatever the column holds, so it can be Nothing for a NULL column. The
            ' schema allows up to 50 characters.
            Return GetColumnValue(Of String)(Columns.HoraInicio)
        End Get
        Set
            SetColumnValue(Columns.HoraInicio, Value)
        End Set
    End Property
      
    <XmlAttribute("HoraTermo")> _
    Public Property HoraTermo As String
        Get
            Return GetColumnValue(Of String)(Columns.HoraTermo)
        End Get
        Set
            SetColumnValue(Columns.HoraTermo, Value)
        End Set
    End Property
      
    #End Region
    
    
    #Region "Typed Columns"
    
    
    #End Region
    #Region "Columns Strings"
    
    Public Shared ReadOnly Property Pk_AnoLectivoTempoLectivoColumn() As TableSchema.TableColumn
        Get
            ' Looks up the column by index in the schema's column list, which follows the Add
            ' order in GetTableSchema.
            Return Schema.Columns(0)
        End Get
    End Property
    
    Public Shared ReadOnly Property Fk_AnoLectivoColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(1)
        End Get
    End Property
    
    Public Shared ReadOnly Property TempoColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(2)
        End Get
    End Property
    
    Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(3)
        End Get
    End Property
    
    Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(4)
        End Get
    End Property
    
    #End Region	

	#Region "Shared Static Insert and Update Methods"

	''' <summary>
	''' Inserts a new row. The constructor marks the record new, and the primary key is left for the
	''' database to assign.
	''' </summary>
	Public Shared Sub Insert(varFk_AnoLectivo As Integer,varTempo As Integer,varHoraInicio As String,varHoraTermo As String)
		Dim item As New AnoLectivoTempoLectivo()
		item.Fk_AnoLectivo = varFk_AnoLectivo
		item.Tempo = varTempo
		item.HoraInicio = varHoraInicio
		item.HoraTermo = varHoraTermo

		' The acting user comes from the web request when there is one, otherwise from the thread
		' principal. It is resolved on every call, not cached.
		If System.Web.HttpContext.Current IsNot Nothing Then
			item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		Else
			item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		End If
	End Sub

	''' <summary>
	''' Overwrites all four data columns of the row with the given primary key without reading that
	''' row first.
	''' </summary>
	Public Shared Sub Update(varPk_AnoLectivoTempoLectivo As Integer,varFk_AnoLectivo As Integer,varTempo As Integer,varHoraInicio As String,varHoraTermo As String)
		Dim item As New AnoLectivoTempoLectivo()
		item.Pk_AnoLectivoTempoLectivo = varPk_AnoLectivoTempoLectivo
		item.Fk_AnoLectivo = varFk_AnoLectivo
		item.Tempo = varTempo
		item.HoraInicio = varHoraInicio
		item.HoraTermo = varHoraTermo
		' Clearing IsNew makes Save issue an update for the existing key instead of an insert.
		item.IsNew = false

		If System.Web.HttpContext.Current IsNot Nothing Then
			item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		Else
			item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		End If
	End Sub
	
	#End Region
	
End Class
End Namespace
