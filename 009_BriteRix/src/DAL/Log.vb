' Maps the D_Log table onto a SubSonic active record, Log, and a list type, LogCollection, that
' can trim loaded rows in memory. The first Log construction, or the first read of Schema, builds
' the table schema once. That schema is registered with the SubSonicProvider data service and
' stored as the shared base schema that CreateQuery and the typed column accessors read. Instance
' properties read and write column values by the database names held in the Columns structure. The
' shared Insert and Update build a record and save it under the current web or thread user.
Option Explicit On
Imports SubSonic
Imports SubSonic.Schema
Imports SubSonic.DataService
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' A class which represents the D_Log table in the ObjectsDB Database.
	''' </summary>
	<Serializable()> _
	Public Class LogCollection
		Inherits ActiveList(Of Log, LogCollection)
		''' <summary>
		''' Removes in place every loaded item whose property differs from any Equals condition in
		''' wheres, then returns the same collection. Conditions of other comparison kinds leave
		''' items untouched. Example: with items whose Tipo is "Erro", "Info", "Erro" and the one
		''' condition Tipo = "Erro", the middle item is removed and two remain.
		''' </summary>
		Public Function Filter() As LogCollection
			' Walks from the last index down, so removing an item does not shift the positions
			' still to be visited.
			For i As Integer = Me.Count - 1 To 0 Step -1
				Dim item As Log = Me(i)
				For Each where As [Where] In wheres
					Dim compare As Boolean = False
					' ColumnName is looked up as a public property name on the item, ignoring case,
					' so database column names such as "IP" and "PK_Log" also match.
					Dim myPi As System.Reflection.PropertyInfo = item.GetType().GetProperty(where.ColumnName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
					If myPi.CanRead Then
						Dim val As Object = myPi.GetValue(item, Nothing)
						Select Case where.Comparison
                            Case Comparison.Equals
                                ' Object.Equals compares type as well as value. An Integer 5
                                ' therefore does not match a Long 5, and that item is removed.
                                ' Nothing matches only Nothing.
                                If Not Object.Equals(val, where.ParameterValue) Then
                                    compare = True
                                End If
                        End Select
                    End If
					' Once one condition fails the item is gone, so the remaining conditions for
					' it are skipped.
					If compare Then
						Me.Remove(item)
						Exit For
					End If
				Next
			Next
			Return Me
		End Function
	End Class

	<Serializable()> _
	Public Class Log
		Inherits ActiveRecord(Of Log)
		#Region ".ctors and Default Settings"

        ''' <summary>
        ''' Builds a blank record: the schema is ensured, defaults are applied and the record is
        ''' marked new, so Save inserts it.
        ''' </summary>
        Public Sub New()
            SetSQLProps()
            InitSetDefaults()
            MarkNew()
        End Sub

        ''' <summary>
        ''' When useDatabaseDefaults is True, ForceDefaults is used instead of SetDefaults. When it
        ''' is False, no defaults are applied at all. Either way the record is marked new.
        ''' </summary>
        Public Sub New(ByVal useDatabaseDefaults As Boolean)
            SetSQLProps()
            If useDatabaseDefaults Then
                ForceDefaults()
            End If
            MarkNew()
        End Sub

        Private Sub InitSetDefaults()
            SetDefaults()
        End Sub

        ''' <summary>
        ''' Ensures the schema, applies defaults, then loads the row whose primary key equals keyID.
        ''' Defaults come first, so loaded values replace them.
        ''' </summary>
        Public Sub New(ByVal keyID As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Follows the same steps as the key constructor but loads by any column name and value.
        ''' </summary>
        Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByParam(columnName,columnValue)
        End Sub

		#End Region

		#Region "Schema and Query Accessor"
		''' <summary>
		''' Every constructor calls this, and so does Schema, so the table definition exists before
		''' any column is read or queried.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub

		''' <summary>
		''' Builds the schema on first access if no Log has been constructed yet. This lets shared
		''' members such as CreateQuery and the typed columns work on their own.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
            Get
                If BaseSchema Is Nothing Then
                    SetSQLProps()
                End If
                Return BaseSchema
            End Get
        End Property

        Private Shared Sub GetTableSchema()
            ' This guard means the table definition is built and registered with the provider only
            ' once.
            If Not IsSchemaInitialized Then
                'Schema declaration
                Dim schema As TableSchema.Table = New TableSchema.Table("D_Log", TableType.Table, DataService.GetInstance("SubSonicProvider"))
                schema.Columns = New TableSchema.TableColumnCollection()
                schema.SchemaName = "dbo"
                 'columns

                Dim colvarPk_Log As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                ' Columns are added in a fixed order. The typed column properties read them back
                ' by position 0 to 7, so inserting or reordering a column here must be matched
                ' there.
                colvarPk_Log.ColumnName = "PK_Log"
                colvarPk_Log.DataType = DbType.Int32
                colvarPk_Log.MaxLength = 0
                ' The database assigns this identity value, which is why neither Insert sets
                ' Pk_Log.
                colvarPk_Log.AutoIncrement = True
                colvarPk_Log.IsNullable = False
                colvarPk_Log.IsPrimaryKey = True
                colvarPk_Log.IsForeignKey = False
                colvarPk_Log.IsReadOnly = False
                schema.Columns.Add(colvarPk_Log)
                Dim colvarIp As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarIp.ColumnName = "IP"
                colvarIp.DataType = DbType.AnsiString
                colvarIp.MaxLength = 50
                colvarIp.AutoIncrement = False
                colvarIp.IsNullable = True
                colvarIp.IsPrimaryKey = False
                colvarIp.IsForeignKey = False
                colvarIp.IsReadOnly = False
                schema.Columns.Add(colvarIp)
                Dim colvarTipo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarTipo.ColumnName = "Tipo"
                colvarTipo.DataType = DbType.AnsiString
                colvarTipo.MaxLength = 250
                colvarTipo.AutoIncrement = False
                colvarTipo.IsNullable = True
                colvarTipo.IsPrimaryKey = False
                colvarTipo.IsForeignKey = False
                colvarTipo.IsReadOnly = False
                schema.Columns.Add(colvarTipo)
                Dim colvarDescricao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarDescricao.ColumnName = "Descricao"
                colvarDescricao.DataType = DbType.AnsiString
                colvarDescricao.MaxLength = 2147483647
                colvarDescricao.AutoIncrement = False
                colvarDescricao.IsNullable = True
                colvarDescricao.IsPrimaryKey = False
                colvarDescricao.IsForeignKey = False
                colvarDescricao.IsReadOnly = False
                schema.Columns.Add(colvarDescricao)
                Dim colvarFicheiro As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarFicheiro.ColumnName = "Ficheiro"
                ' This binary column holds raw bytes and is surfaced as the Byte() property
                ' Ficheiro.
                colvarFicheiro.DataType = DbType.Binary
                colvarFicheiro.MaxLength = 2147483647
                colvarFicheiro.AutoIncrement = False
                colvarFicheiro.IsNullable = True
                colvarFicheiro.IsPrimaryKey = False
                colvarFicheiro.IsForeignKey = False
                colvarFicheiro.IsReadOnly = False
                schema.Columns.Add(colvarFicheiro)
                Dim colvarNomeFicheiro As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarNomeFicheiro.ColumnName = "NomeFicheiro"
                colvarNomeFicheiro.DataType = DbType.AnsiString
                colvarNomeFicheiro.MaxLength = 255
                colvarNomeFicheiro.AutoIncrement = False
                colvarNomeFicheiro.IsNullable = True
                colvarNomeFicheiro.IsPrimaryKey = False
                colvarNomeFicheiro.IsForeignKey = False
                colvarNomeFicheiro.IsReadOnly = False
                schema.Columns.Add(colvarNomeFicheiro)
                Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarCreatedOn.ColumnName = "CreatedOn"
                colvarCreatedOn.DataType = DbType.DateTime
                colvarCreatedOn.MaxLength = 0
                colvarCreatedOn.AutoIncrement = False
                colvarCreatedOn.IsNullable = True
                colvarCreatedOn.IsPrimaryKey = False
                colvarCreatedOn.IsForeignKey = False
                colvarCreatedOn.IsReadOnly = False
                schema.Columns.Add(colvarCreatedOn)
                Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
                colvarCreatedBy.ColumnName = "CreatedBy"
                colvarCreatedBy.DataType = DbType.AnsiString
                colvarCreatedBy.MaxLength = 50
                colvarCreatedBy.AutoIncrement = False
                colvarCreatedBy.IsNullable = True
                colvarCreatedBy.IsPrimaryKey = False
                colvarCreatedBy.IsForeignKey = False
                colvarCreatedBy.IsReadOnly = False
                schema.Columns.Add(colvarCreatedBy)

                ' BaseSchema is what Schema returns from now on. Registering the schema under the
                ' name D_Log lets provider-level queries find the table by that name.
                BaseSchema = schema
                'add this schema to the provider
                'so we can query it later
                DataService.Providers("SubSonicProvider").AddSchema("D_Log", schema)
            End If
        End Sub

		Public Shared Function CreateQuery() As Query
			' Returns a query over D_Log with no conditions. Callers add conditions before running
			' it.
			Return New Query(Schema)
		End Function
		#End Region

		#Region "Props"
		<XmlAttribute("Pk_Log")> _
		Public Property Pk_Log() As Integer
			Get
				' Column values are looked up by the database name held in Columns, not by the
				' property name.
				Return GetColumnValue(Of Integer)(Columns.Pk_Log)
			End Get
			Set(value As Integer)
                SetColumnValue(Columns.Pk_Log, value)
            End Set
		End Property

		<XmlAttribute("Ip")> _
		Public Property Ip() As String
			Get
				' Ip reads the column "IP". The difference in case is why Columns keeps the
				' database spelling.
				Return GetColumnValue(Of String)(Columns.Ip)
			End Get
			Set(value As String)
                SetColumnValue(Columns.Ip, value)
            End Set
		End Property

		<XmlAttribute("Tipo")> _
		Public Property Tipo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Tipo)
			End Get
			Set(value As String)
                SetColumnValue(Columns.Tipo, value)
            End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(value As String)
                SetColumnValue(Columns.Descricao, value)
            End Set
		End Property

		<XmlAttribute("Ficheiro")> _
		Public Property Ficheiro() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Ficheiro)
			End Get
			Set(value As Byte())
                SetColumnValue(Columns.Ficheiro, value)
            End Set
		End Property

        <XmlAttribute("NomeFicheiro")> _
        Public Property NomeFicheiro() As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeFicheiro)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeFicheiro, value)
            End Set
        End Property

        <XmlAttribute("CreatedOn")> _
        Public Property CreatedOn() As DateTime
            Get
                ' A null database value is read as 1 January 1900 rather than failing. This
                ' property alone cannot tell a null from that date, which is what
                ' CreatedOnHasValue is for.
                Dim colValue = GetColumnValue(Of Nullable(Of System.DateTime))(Columns.CreatedOn)
                If (Not colValue.HasValue) Then
                    Return New DateTime(1900, 1, 1)
                Else
                    Return colValue.Value
                End If
            End Get
            Set(value As DateTime)
                SetColumnValue(Columns.CreatedOn, value)
            End Set
        End Property

        ''' <summary>
        ''' Excluded from XML serialisation because it reflects whether CreatedOn is null rather
        ''' than holding data of its own.
        ''' </summary>
        <XmlIgnore()> _
        Public Property CreatedOnHasValue() As Boolean
            Get
                Return GetColumnValue(Of Nullable(Of System.DateTime))(Columns.CreatedOn).HasValue
            End Get
            Set(value As Boolean)
                ' Setting False stores Nothing. Setting True fills a missing value with 1 January
                ' 1900 and leaves an existing date unchanged. Example: CreatedOn is null and this
                ' is set to True; CreatedOn then reads 1900-01-01 and this property reads True.
                Dim uCollavarCreatedOn As Nullable(Of System.DateTime) = GetColumnValue(Of Nullable(Of System.DateTime))(Columns.CreatedOn)
                If Not value Then
                    SetColumnValue(Columns.CreatedOn, Nothing)
                ElseIf value And Not uCollavarCreatedOn.HasValue Then
                    SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(value As String)
                SetColumnValue(Columns.CreatedBy, value)
            End Set
		End Property

		#End Region




		#Region "Shared Insert"
		''' <summary>
		''' Inserts a record, can be used with the Object Query Builder
		''' </summary>
		Public Shared Sub Insert(varIp As String, varTipo As String, varDescricao As String, varFicheiro As Byte(), varNomeFicheiro As String, varCreatedOn As DateTime, varCreatedBy As String)

			' The constructor marks the record as new, so Save inserts it and the database
			' supplies Pk_Log.
			Dim item As New Log()


            item.Ip = varIp
            item.Tipo = varTipo
            item.Descricao = varDescricao
            item.Ficheiro = varFicheiro
            item.NomeFicheiro = varNomeFicheiro
            item.CreatedOn = varCreatedOn
            item.CreatedBy = varCreatedBy

			' The name passed to Save comes from the web request when there is one, otherwise from
			' the thread principal. It is resolved on each call rather than cached.
			If System.Web.HttpContext.Current IsNot Nothing Then
				item.Save(System.Web.HttpContext.Current.User.Identity.Name)
			Else
				item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
			End If
		End Sub
		#End Region


		#Region "Shared Update"
		''' <summary>
		''' Updates a record, can be used with the Object Query Builder
		''' </summary>
		Public Shared Sub Update(varPk_Log As Integer, varIp As String, varTipo As String, varDescricao As String, varFicheiro As Byte(), varNomeFicheiro As String, varCreatedOn As DateTime, varCreatedBy As String)
			Dim item As New Log()

            ' Every column, key included, is set from the arguments, so each call overwrites the
            ' whole row rather than only the changed fields.
            item.Pk_Log = varPk_Log
            item.Ip = varIp
            item.Tipo = varTipo
            item.Descricao = varDescricao
            item.Ficheiro = varFicheiro
            item.NomeFicheiro = varNomeFicheiro
            item.CreatedOn = varCreatedOn
            item.CreatedBy = varCreatedBy

            ' Clearing IsNew makes Save update the row with this key instead of inserting a new
            ' one. The row is not read first.
            item.IsNew = False

			If System.Web.HttpContext.Current IsNot Nothing Then
				item.Save(System.Web.HttpContext.Current.User.Identity.Name)
			Else
				item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
			End If
		End Sub
		#End Region


		#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns the schema column by position. This relies on the
		''' order of GetTableSchema: 0 is PK_Log through to 7, which is CreatedBy.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IpColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property FicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property
		#End Region


		#Region "Columns Struct"
		''' <summary>
		''' The shared fields hold the database column names used by the property getters and
		''' setters. For example, Ip maps to "IP" and Pk_Log to "PK_Log".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Log As String = "PK_Log"
			Public Shared Ip As String = "IP"
			Public Shared Tipo As String = "Tipo"
			Public Shared Descricao As String = "Descricao"
			Public Shared Ficheiro As String = "Ficheiro"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
		End Structure
		#End Region
		
	End Class
End Namespace
