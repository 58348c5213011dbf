Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ProfessorTurno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorTurno
		Inherits ActiveRecord(Of ProfessorTurno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record for insertion. The schema comes first because SetDefaults and the property
		''' accessors resolve columns through it, and MarkNew comes last so a later save performs an
		''' insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. ForceDefaults runs only when useDatabaseDefaults is True, so
		''' passing False yields a new record with no defaults applied.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared wrapper over the base SetDefaults, used by three of the four constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_ProfessorTurno equals keyID, for example New ProfessorTurno(5).
		''' SetDefaults runs before the load, and the record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column equality, for example Columns.Fk_Professor with 40. The name should
		''' come from the Columns structure so it matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs at the start of every constructor and from the Schema getter. Repeated calls are
		''' cheap because GetTableSchema returns at once when the schema is already initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: if BaseSchema is Nothing it builds the schema, so Shared members such as
		''' CreateQuery and the column properties can run without an instance.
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
		''' One-time construction of the M_ProfessorTurno description under the dbo schema. Eleven
		''' columns are added, and their order fixes the indexes 0 to 10 used by the typed column
		''' properties. The finished table is stored in BaseSchema and registered with the
		''' "SubSonicProvider" provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_ProfessorTurno", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity primary key: AutoIncrement True and non-nullable. It is the only column
				' here that cannot be NULL.
				Dim colvarPk_ProfessorTurno As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorTurno.ColumnName = "PK_ProfessorTurno"
				colvarPk_ProfessorTurno.DataType = DbType.Int32
				colvarPk_ProfessorTurno.MaxLength = 0
				colvarPk_ProfessorTurno.AutoIncrement = True
				colvarPk_ProfessorTurno.IsNullable = False
				colvarPk_ProfessorTurno.IsPrimaryKey = True
				colvarPk_ProfessorTurno.IsForeignKey = False
				colvarPk_ProfessorTurno.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorTurno)

				' Boolean column that allows NULL. The Activo property maps NULL to False.
				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

				' Nullable DateTime column. It is one of three date columns, with Fim and Inicio,
				' that share the same placeholder handling in their properties.
				Dim colvarDataAtribuicao As New TableSchema.TableColumn(schema)
				colvarDataAtribuicao.ColumnName = "DataAtribuicao"
				colvarDataAtribuicao.DataType = DbType.DateTime
				colvarDataAtribuicao.MaxLength = 0
				colvarDataAtribuicao.AutoIncrement = False
				colvarDataAtribuicao.IsNullable = True
				colvarDataAtribuicao.IsPrimaryKey = False
				colvarDataAtribuicao.IsForeignKey = False
				colvarDataAtribuicao.IsReadOnly = False
				schema.Columns.Add(colvarDataAtribuicao)

				' Declared as a foreign key to M_OfertaTurno.
				Dim colvarFk_OfertaTurno As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurno.ColumnName = "FK_OfertaTurno"
				colvarFk_OfertaTurno.DataType = DbType.Int32
				colvarFk_OfertaTurno.MaxLength = 0
				colvarFk_OfertaTurno.AutoIncrement = False
				colvarFk_OfertaTurno.IsNullable = True
				colvarFk_OfertaTurno.IsPrimaryKey = False
				colvarFk_OfertaTurno.IsForeignKey = True
				colvarFk_OfertaTurno.IsReadOnly = False
				colvarFk_OfertaTurno.ForeignKeyTableName = "M_OfertaTurno"
				schema.Columns.Add(colvarFk_OfertaTurno)

				' Declared as a foreign key to P_Professor. It is one of only two columns here
				' that name a foreign-key table.
				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = True
				colvarFk_Professor.IsReadOnly = False
				colvarFk_Professor.ForeignKeyTableName = "P_Professor"
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarFim As New TableSchema.TableColumn(schema)
				colvarFim.ColumnName = "Fim"
				colvarFim.DataType = DbType.DateTime
				colvarFim.MaxLength = 0
				colvarFim.AutoIncrement = False
				colvarFim.IsNullable = True
				colvarFim.IsPrimaryKey = False
				colvarFim.IsForeignKey = False
				colvarFim.IsReadOnly = False
				schema.Columns.Add(colvarFim)

				' This and the next two integer columns are declared with IsForeignKey False and
				' no ForeignKeyTableName, so the schema treats them as plain integers.
				Dim colvarFk_MotivoSubstituicao As New TableSchema.TableColumn(schema)
				colvarFk_MotivoSubstituicao.ColumnName = "FK_MotivoSubstituicao"
				colvarFk_MotivoSubstituicao.DataType = DbType.Int32
				colvarFk_MotivoSubstituicao.MaxLength = 0
				colvarFk_MotivoSubstituicao.AutoIncrement = False
				colvarFk_MotivoSubstituicao.IsNullable = True
				colvarFk_MotivoSubstituicao.IsPrimaryKey = False
				colvarFk_MotivoSubstituicao.IsForeignKey = False
				colvarFk_MotivoSubstituicao.IsReadOnly = False
				schema.Columns.Add(colvarFk_MotivoSubstituicao)

				Dim colvarFk_OfertaProfessorSubstituido As New TableSchema.TableColumn(schema)
				colvarFk_OfertaProfessorSubstituido.ColumnName = "FK_OfertaProfessorSubstituido"
				colvarFk_OfertaProfessorSubstituido.DataType = DbType.Int32
				colvarFk_OfertaProfessorSubstituido.MaxLength = 0
				colvarFk_OfertaProfessorSubstituido.AutoIncrement = False
				colvarFk_OfertaProfessorSubstituido.IsNullable = True
				colvarFk_OfertaProfessorSubstituido.IsPrimaryKey = False
				colvarFk_OfertaProfessorSubstituido.IsForeignKey = False
				colvarFk_OfertaProfessorSubstituido.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaProfessorSubstituido)

				Dim colvarFk_ProfessorSubstitui As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSubstitui.ColumnName = "FK_ProfessorSubstitui"
				colvarFk_ProfessorSubstitui.DataType = DbType.Int32
				colvarFk_ProfessorSubstitui.MaxLength = 0
				colvarFk_ProfessorSubstitui.AutoIncrement = False
				colvarFk_ProfessorSubstitui.IsNullable = True
				colvarFk_ProfessorSubstitui.IsPrimaryKey = False
				colvarFk_ProfessorSubstitui.IsForeignKey = False
				colvarFk_ProfessorSubstitui.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorSubstitui)

				Dim colvarInicio As New TableSchema.TableColumn(schema)
				colvarInicio.ColumnName = "Inicio"
				colvarInicio.DataType = DbType.DateTime
				colvarInicio.MaxLength = 0
				colvarInicio.AutoIncrement = False
				colvarInicio.IsNullable = True
				colvarInicio.IsPrimaryKey = False
				colvarInicio.IsForeignKey = False
				colvarInicio.IsReadOnly = False
				schema.Columns.Add(colvarInicio)

				' String column with MaxLength 0. Unlike the other nullable columns, its property
				' has no HasValue companion and passes NULL through as Nothing.
				Dim colvarModulosNaoLecionados As New TableSchema.TableColumn(schema)
				colvarModulosNaoLecionados.ColumnName = "ModulosNaoLecionados"
				colvarModulosNaoLecionados.DataType = DbType.String
				colvarModulosNaoLecionados.MaxLength = 0
				colvarModulosNaoLecionados.AutoIncrement = False
				colvarModulosNaoLecionados.IsNullable = True
				colvarModulosNaoLecionados.IsPrimaryKey = False
				colvarModulosNaoLecionados.IsForeignKey = False
				colvarModulosNaoLecionados.IsReadOnly = False
				schema.Columns.Add(colvarModulosNaoLecionados)

				' Assigned only after all eleven columns exist, so BaseSchema is never exposed
				' with a partial column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_ProfessorTurno", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a Query over M_ProfessorTurno. Going through Schema guarantees the table
		''' description exists before the query uses it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read straight as Integer with no NULL handling, which relies on the key column being
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_ProfessorTurno")> _
		Public Property Pk_ProfessorTurno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorTurno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorTurno, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so False alone does not show whether the flag was ever stored;
		''' ActivoHasValue does.
		''' </summary>
		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True writes False only when the column is NULL, so a
		''' stored True survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL date reads back as a fixed placeholder DateTime built in this getter. Callers
		''' comparing dates should check DataAtribuicaoHasValue rather than trust the placeholder.
		''' </summary>
		<XmlAttribute("DataAtribuicao")> _
		Public Property DataAtribuicao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAtribuicao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataAtribuicao, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores the same placeholder DateTime that the getter
		''' returns for NULL. After that, HasValue reports True even though no real date was given.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataAtribuicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAtribuicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAtribuicao)
				If Not value Then
					SetColumnValue(Columns.DataAtribuicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataAtribuicao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. The setter always stores a value, so only Fk_OfertaTurnoHasValue can
		''' write NULL.
		''' </summary>
		<XmlAttribute("Fk_OfertaTurno")> _
		Public Property Fk_OfertaTurno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurno, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the link to NULL. Setting True writes 0 only if the link is
		''' currently NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, which is indistinguishable from a stored 0 without
		''' Fk_ProfessorHasValue.
		''' </summary>
		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
			End Set
		End Property

		''' <summary>
		''' For example, with Fk_Professor at 40, setting True leaves 40, and setting False stores
		''' NULL so Fk_Professor then reads 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-placeholder mapping as DataAtribuicao.
		''' </summary>
		<XmlAttribute("Fim")> _
		Public Property Fim() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Fim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Fim, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on NULL stores the placeholder date; setting True on an existing date
		''' leaves it unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property FimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Fim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Fim)
				If Not value Then
					SetColumnValue(Columns.Fim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0; FK_MotivoSubstituicao is a plain integer column in the schema.
		''' </summary>
		<XmlAttribute("Fk_MotivoSubstituicao")> _
		Public Property Fk_MotivoSubstituicao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoSubstituicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MotivoSubstituicao, value)
			End Set
		End Property

		''' <summary>
		''' Same pattern: False stores NULL, and True fills 0 only when NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MotivoSubstituicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoSubstituicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoSubstituicao)
				If Not value Then
					SetColumnValue(Columns.Fk_MotivoSubstituicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MotivoSubstituicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0; check Fk_OfertaProfessorSubstituidoHasValue before treating 0 as an id.
		''' </summary>
		<XmlAttribute("Fk_OfertaProfessorSubstituido")> _
		Public Property Fk_OfertaProfessorSubstituido() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaProfessorSubstituido)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaProfessorSubstituido, value)
			End Set
		End Property

		''' <summary>
		''' True never overwrites an existing id; it only replaces NULL with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaProfessorSubstituidoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaProfessorSubstituido) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaProfessorSubstituido)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaProfessorSubstituido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaProfessorSubstituido, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, and any assignment here stores a non-null integer.
		''' </summary>
		<XmlAttribute("Fk_ProfessorSubstitui")> _
		Public Property Fk_ProfessorSubstitui() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSubstitui)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSubstitui, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores NULL; setting True writes 0 only when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorSubstituiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSubstitui) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSubstitui)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSubstitui, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSubstitui, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same placeholder mapping for NULL as DataAtribuicao and Fim.
		''' </summary>
		<XmlAttribute("Inicio")> _
		Public Property Inicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Inicio, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on NULL stores the placeholder date, so Inicio then returns it; an existing
		''' date is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property InicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio)
				If Not value Then
					SetColumnValue(Columns.Inicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Inicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Returned as stored, so a NULL column yields Nothing rather than an empty string, and
		''' callers must handle Nothing.
		''' </summary>
		<XmlAttribute("ModulosNaoLecionados")> _
		Public Property ModulosNaoLecionados() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModulosNaoLecionados)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModulosNaoLecionados, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed columns are positional: each index below must match the Add order in
		''' GetTableSchema, from 0 for PK_ProfessorTurno to 10 for ModulosNaoLecionados.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataAtribuicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property FimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MotivoSubstituicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaProfessorSubstituidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorSubstituiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property InicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' The last index is 10, since GetTableSchema adds eleven columns; a new column added at
		''' the end would take index 11.
		''' </summary>
		Public Shared ReadOnly Property ModulosNaoLecionadosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Names used as keys by every property accessor. Each value must match the ColumnName set
		''' in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' This instance field exists because a Visual Basic Structure must declare at least
			''' one instance member; the column names are all Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorTurno As String = "PK_ProfessorTurno"
			Public Shared Activo As String = "Activo"
			Public Shared DataAtribuicao As String = "DataAtribuicao"
			Public Shared Fk_OfertaTurno As String = "FK_OfertaTurno"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fim As String = "Fim"
			Public Shared Fk_MotivoSubstituicao As String = "FK_MotivoSubstituicao"
			Public Shared Fk_OfertaProfessorSubstituido As String = "FK_OfertaProfessorSubstituido"
			Public Shared Fk_ProfessorSubstitui As String = "FK_ProfessorSubstitui"
			Public Shared Inicio As String = "Inicio"
			Public Shared ModulosNaoLecionados As String = "ModulosNaoLecionados"
		End Structure
#End Region
	End Class
End Namespace
