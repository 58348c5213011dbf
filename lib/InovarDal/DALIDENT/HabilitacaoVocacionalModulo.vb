Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacaoVocacionalModulo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacaoVocacionalModulo
		Inherits ActiveRecord(Of HabilitacaoVocacionalModulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is built before SetDefaults runs, since defaults and every column access look
		''' columns up in it; MarkNew then ensures a save inserts a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False leaves all nine columns without defaults, so every nullable one reports HasValue
		''' False; True uses ForceDefaults in place of SetDefaults.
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
		''' Loads by primary key; no MarkNew, so whether the record counts as existing follows from
		''' the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a database column name from Columns, for example "FK_Modulo", rather than the
		''' property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this, but IsSchemaInitialized limits the actual build to the
		''' first call.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds on first use so the shared typed columns and CreateQuery work with no instance.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Declares nine columns on the SubSonicProviderIdentificacao provider in dbo; the Add
		''' order fixes the indexes 0 to 8 used by the typed column properties, so any change here
		''' must be mirrored there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_HabilitacaoVocacionalModulo", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_HabilitacaoVocacionalModulo As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacaoVocacionalModulo.ColumnName = "PK_HabilitacaoVocacionalModulo"
				colvarPk_HabilitacaoVocacionalModulo.DataType = DbType.Int32
				colvarPk_HabilitacaoVocacionalModulo.MaxLength = 0
				' Only this key is an identity and non-nullable; every other column allows null
				' and has a HasValue companion unless it is a string.
				colvarPk_HabilitacaoVocacionalModulo.AutoIncrement = True
				colvarPk_HabilitacaoVocacionalModulo.IsNullable = False
				colvarPk_HabilitacaoVocacionalModulo.IsPrimaryKey = True
				colvarPk_HabilitacaoVocacionalModulo.IsForeignKey = False
				colvarPk_HabilitacaoVocacionalModulo.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacaoVocacionalModulo)

				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				' Ano is a plain nullable integer with no foreign key, unlike FK_Ano, which
				' references D_Ano.
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				Dim colvarDataNotaModulo As New TableSchema.TableColumn(schema)
				colvarDataNotaModulo.ColumnName = "DataNotaModulo"
				colvarDataNotaModulo.DataType = DbType.DateTime
				colvarDataNotaModulo.MaxLength = 0
				colvarDataNotaModulo.AutoIncrement = False
				colvarDataNotaModulo.IsNullable = True
				colvarDataNotaModulo.IsPrimaryKey = False
				colvarDataNotaModulo.IsForeignKey = False
				colvarDataNotaModulo.IsReadOnly = False
				schema.Columns.Add(colvarDataNotaModulo)

				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = True
				colvarFk_Ano.IsReadOnly = False
				colvarFk_Ano.ForeignKeyTableName = "D_Ano"
				schema.Columns.Add(colvarFk_Ano)

				Dim colvarFk_HabilitacaoVocacionalDisciplina As New TableSchema.TableColumn(schema)
				colvarFk_HabilitacaoVocacionalDisciplina.ColumnName = "FK_HabilitacaoVocacionalDisciplina"
				colvarFk_HabilitacaoVocacionalDisciplina.DataType = DbType.Int32
				colvarFk_HabilitacaoVocacionalDisciplina.MaxLength = 0
				colvarFk_HabilitacaoVocacionalDisciplina.AutoIncrement = False
				colvarFk_HabilitacaoVocacionalDisciplina.IsNullable = True
				colvarFk_HabilitacaoVocacionalDisciplina.IsPrimaryKey = False
				colvarFk_HabilitacaoVocacionalDisciplina.IsForeignKey = True
				colvarFk_HabilitacaoVocacionalDisciplina.IsReadOnly = False
				' References D_HabilitacaoVocacionalDisciplina.
				colvarFk_HabilitacaoVocacionalDisciplina.ForeignKeyTableName = "D_HabilitacaoVocacionalDisciplina"
				schema.Columns.Add(colvarFk_HabilitacaoVocacionalDisciplina)

				Dim colvarFk_Modulo As New TableSchema.TableColumn(schema)
				colvarFk_Modulo.ColumnName = "FK_Modulo"
				colvarFk_Modulo.DataType = DbType.Int32
				colvarFk_Modulo.MaxLength = 0
				colvarFk_Modulo.AutoIncrement = False
				colvarFk_Modulo.IsNullable = True
				colvarFk_Modulo.IsPrimaryKey = False
				colvarFk_Modulo.IsForeignKey = True
				colvarFk_Modulo.IsReadOnly = False
				' Foreign key target is D_Moduloes as spelled here; it must match the name the
				' provider knows.
				colvarFk_Modulo.ForeignKeyTableName = "D_Moduloes"
				schema.Columns.Add(colvarFk_Modulo)

				Dim colvarNomeModulo As New TableSchema.TableColumn(schema)
				colvarNomeModulo.ColumnName = "NomeModulo"
				colvarNomeModulo.DataType = DbType.String
				colvarNomeModulo.MaxLength = 0
				colvarNomeModulo.AutoIncrement = False
				colvarNomeModulo.IsNullable = True
				colvarNomeModulo.IsPrimaryKey = False
				colvarNomeModulo.IsForeignKey = False
				colvarNomeModulo.IsReadOnly = False
				schema.Columns.Add(colvarNomeModulo)

				Dim colvarNotaModulo As New TableSchema.TableColumn(schema)
				colvarNotaModulo.ColumnName = "NotaModulo"
				' NotaModulo is stored as a string, so no numeric range or format is enforced at
				' this layer.
				colvarNotaModulo.DataType = DbType.String
				colvarNotaModulo.MaxLength = 0
				colvarNotaModulo.AutoIncrement = False
				colvarNotaModulo.IsNullable = True
				colvarNotaModulo.IsPrimaryKey = False
				colvarNotaModulo.IsForeignKey = False
				colvarNotaModulo.IsReadOnly = False
				schema.Columns.Add(colvarNotaModulo)

				Dim colvarRegistoManual As New TableSchema.TableColumn(schema)
				colvarRegistoManual.ColumnName = "RegistoManual"
				' Nullable Boolean, so the column has three states: null, False and True, which
				' the RegistoManual properties fold into two.
				colvarRegistoManual.DataType = DbType.Boolean
				colvarRegistoManual.MaxLength = 0
				colvarRegistoManual.AutoIncrement = False
				colvarRegistoManual.IsNullable = True
				colvarRegistoManual.IsPrimaryKey = False
				colvarRegistoManual.IsForeignKey = False
				colvarRegistoManual.IsReadOnly = False
				schema.Columns.Add(colvarRegistoManual)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_HabilitacaoVocacionalModulo", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Built over Schema, which guarantees the nine-column description exists.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_HabilitacaoVocacionalModulo")> _
		Public Property Pk_HabilitacaoVocacionalModulo() As Integer
			Get
				' The key is non-nullable and read directly; it stays whatever the record holds
				' until the database assigns a value on insert.
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacaoVocacionalModulo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacaoVocacionalModulo, value)
			End Set
		End Property

		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				' Null reads as 0, so a missing Ano and a stored 0 look the same; AnoHasValue
				' tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null. True writes 0 only when the column is null, so True on Ano
				' = 3 keeps 3, while True on null gives 0 with HasValue True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataNotaModulo")> _
		Public Property DataNotaModulo() As DateTime
			Get
				' Null comes back as 1900-01-01, indistinguishable from a stored 1900-01-01
				' without DataNotaModuloHasValue; the XML attribute carries the same sentinel for
				' a null date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNotaModulo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Assigning any date stores it, including 1900-01-01; only DataNotaModuloHasValue
				' = False stores null.
				SetColumnValue(Columns.DataNotaModulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataNotaModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNotaModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null; True on a null column writes the 1900-01-01 sentinel and
				' otherwise leaves the date as is.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNotaModulo)
				If Not value Then
					SetColumnValue(Columns.DataNotaModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNotaModulo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				' Null reads as 0; since 0 is also what HasValue = True writes, only
				' Fk_AnoHasValue shows whether the key is really set.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the key to null; True writes 0 only if it was null and leaves an
				' existing key alone.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_HabilitacaoVocacionalDisciplina")> _
		Public Property Fk_HabilitacaoVocacionalDisciplina() As Integer
			Get
				' Null reads as 0; check Fk_HabilitacaoVocacionalDisciplinaHasValue before
				' treating 0 as a real reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacaoVocacionalDisciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_HabilitacaoVocacionalDisciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_HabilitacaoVocacionalDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacaoVocacionalDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same pattern: False stores null, True writes 0 only when the column was empty.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacaoVocacionalDisciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_HabilitacaoVocacionalDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_HabilitacaoVocacionalDisciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Modulo")> _
		Public Property Fk_Modulo() As Integer
			Get
				' Null reads as 0, so a record with no module and one holding key 0 look identical
				' here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Modulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null; True fills 0 only on a null column, keeping any existing
				' module key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If Not value Then
					SetColumnValue(Columns.Fk_Modulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Modulo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeModulo")> _
		Public Property NomeModulo() As String
			Get
				' String column with no HasValue companion and no sentinel: the value is passed
				' through as GetColumnValue returns it.
				Return GetColumnValue(Of String)(Columns.NomeModulo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeModulo, value)
			End Set
		End Property

		<XmlAttribute("NotaModulo")> _
		Public Property NotaModulo() As String
			Get
				' Passed through like NomeModulo; any grade format is left to callers.
				Return GetColumnValue(Of String)(Columns.NotaModulo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaModulo, value)
			End Set
		End Property

		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				' Null reads as False, so an unset flag and an explicit False look the same;
				' RegistoManualHasValue separates them, and the XML attribute shows False for
				' null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				' Both True and False are stored as values; only RegistoManualHasValue = False
				' returns the column to null.
				SetColumnValue(Columns.RegistoManual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True writes False only when the column is null, so True on a
				' stored True keeps True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_HabilitacaoVocacionalModuloColumn() As TableSchema.TableColumn
			Get
				' Indexes 0 to 8 follow the Add order: key, Ano, DataNotaModulo, FK_Ano,
				' FK_HabilitacaoVocacionalDisciplina, FK_Modulo, NomeModulo, NotaModulo,
				' RegistoManual.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				' Index 1 holds while Ano is the second column added; note this is Ano, not FK_Ano
				' at index 3.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataNotaModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				' Index 3 is FK_Ano, the foreign key to D_Ano, not the plain Ano column.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_HabilitacaoVocacionalDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ModuloColumn() As TableSchema.TableColumn
			Get
				' Index 5 depends on FK_Modulo being the sixth column added.
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NomeModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NotaModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				' Index 8 is the last column; adding a column before it in GetTableSchema would
				' shift this.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' x exists only because a VB structure must declare an instance member; the shared
			''' strings are the database column names that every accessor passes in, with "FK_"
			''' upper case as the database spells it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HabilitacaoVocacionalModulo As String = "PK_HabilitacaoVocacionalModulo"
			Public Shared Ano As String = "Ano"
			Public Shared DataNotaModulo As String = "DataNotaModulo"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_HabilitacaoVocacionalDisciplina As String = "FK_HabilitacaoVocacionalDisciplina"
			Public Shared Fk_Modulo As String = "FK_Modulo"
			Public Shared NomeModulo As String = "NomeModulo"
			Public Shared NotaModulo As String = "NotaModulo"
			Public Shared RegistoManual As String = "RegistoManual"
		End Structure
#End Region
	End Class
End Namespace
