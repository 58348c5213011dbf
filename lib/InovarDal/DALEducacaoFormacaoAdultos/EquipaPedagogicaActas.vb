Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALEducacaoFormacaoAdultos
	''' <summary>
	''' This is an ActiveRecord class which wraps the E_EquipaPedagogicaActas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActas
		Inherits ActiveRecord(Of EquipaPedagogicaActas)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema first, applies the column defaults through InitSetDefaults, and
		''' only then flags the record new. The first save therefore inserts a row into
		''' E_EquipaPedagogicaActas rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' InitSetDefaults is skipped entirely. With useDatabaseDefaults False the columns start
		''' with no defaults applied, and with True ForceDefaults supplies them instead. The record
		''' is marked new in both cases.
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
		''' Loads one existing row by its primary key, PK_EquipaPedagogicaActas. SetSQLProps runs
		''' first so the schema exists before LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Pass a name from the Columns structure, for example
		''' Columns.Fk_Turma with an FK_Turma value, so the name matches the schema exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by the Schema getter. Repeated calls
		''' cost little, because GetTableSchema builds nothing once IsSchemaInitialized is true.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema if BaseSchema is still Nothing. This lets CreateQuery and the typed
		''' column accessors work without any instance having been created.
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
			If Not IsSchemaInitialized Then
				' SubSonicProviderEFA appears again in the AddSchema call below and in
				' DB.Provider. Renaming it in only one place would bind this table to a different
				' provider than the one the rest of the layer queries.
				Dim schema As New TableSchema.Table("E_EquipaPedagogicaActas", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The twelve columns are added in a fixed order, PK_EquipaPedagogicaActas at index
				' 0 through NumAta at index 11, and the typed column accessors depend on exactly
				' these positions. The key is auto-incremented and non-nullable, while every other
				' column accepts NULL.
				Dim colvarPk_EquipaPedagogicaActas As New TableSchema.TableColumn(schema)
				colvarPk_EquipaPedagogicaActas.ColumnName = "PK_EquipaPedagogicaActas"
				colvarPk_EquipaPedagogicaActas.DataType = DbType.Int32
				colvarPk_EquipaPedagogicaActas.MaxLength = 0
				colvarPk_EquipaPedagogicaActas.AutoIncrement = True
				colvarPk_EquipaPedagogicaActas.IsNullable = False
				colvarPk_EquipaPedagogicaActas.IsPrimaryKey = True
				colvarPk_EquipaPedagogicaActas.IsForeignKey = False
				colvarPk_EquipaPedagogicaActas.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquipaPedagogicaActas)

				Dim colvarActa As New TableSchema.TableColumn(schema)
				colvarActa.ColumnName = "Acta"
				colvarActa.DataType = DbType.String
				colvarActa.MaxLength = 0
				colvarActa.AutoIncrement = False
				colvarActa.IsNullable = True
				colvarActa.IsPrimaryKey = False
				colvarActa.IsForeignKey = False
				colvarActa.IsReadOnly = False
				schema.Columns.Add(colvarActa)

				' Nullable Boolean in the table. The ActaBloqueada property reports NULL as False,
				' so ActaBloqueadaHasValue is the only way to see whether a value was stored.
				Dim colvarActaBloqueada As New TableSchema.TableColumn(schema)
				colvarActaBloqueada.ColumnName = "ActaBloqueada"
				colvarActaBloqueada.DataType = DbType.Boolean
				colvarActaBloqueada.MaxLength = 0
				colvarActaBloqueada.AutoIncrement = False
				colvarActaBloqueada.IsNullable = True
				colvarActaBloqueada.IsPrimaryKey = False
				colvarActaBloqueada.IsForeignKey = False
				colvarActaBloqueada.IsReadOnly = False
				schema.Columns.Add(colvarActaBloqueada)

				' Binary column read and written whole through the Byte() property Anexo. Unlike
				' the Boolean, DateTime and Int32 columns, it has no null-to-default mapping.
				Dim colvarAnexo As New TableSchema.TableColumn(schema)
				colvarAnexo.ColumnName = "Anexo"
				colvarAnexo.DataType = DbType.Binary
				colvarAnexo.MaxLength = 0
				colvarAnexo.AutoIncrement = False
				colvarAnexo.IsNullable = True
				colvarAnexo.IsPrimaryKey = False
				colvarAnexo.IsForeignKey = False
				colvarAnexo.IsReadOnly = False
				schema.Columns.Add(colvarAnexo)

				' Nullable DateTime. The Data property turns NULL into a fixed placeholder
				' DateTime instead of Nothing.
				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				' First of four nullable foreign keys, each recording its referenced table in
				' ForeignKeyTableName: E_Presidente here, then E_Sala, E_Secretario and M_Turma.
				' All four properties read NULL as 0.
				Dim colvarFk_Presidente As New TableSchema.TableColumn(schema)
				colvarFk_Presidente.ColumnName = "FK_Presidente"
				colvarFk_Presidente.DataType = DbType.Int32
				colvarFk_Presidente.MaxLength = 0
				colvarFk_Presidente.AutoIncrement = False
				colvarFk_Presidente.IsNullable = True
				colvarFk_Presidente.IsPrimaryKey = False
				colvarFk_Presidente.IsForeignKey = True
				colvarFk_Presidente.IsReadOnly = False
				colvarFk_Presidente.ForeignKeyTableName = "E_Presidente"
				schema.Columns.Add(colvarFk_Presidente)

				Dim colvarFk_Sala As New TableSchema.TableColumn(schema)
				colvarFk_Sala.ColumnName = "FK_Sala"
				colvarFk_Sala.DataType = DbType.Int32
				colvarFk_Sala.MaxLength = 0
				colvarFk_Sala.AutoIncrement = False
				colvarFk_Sala.IsNullable = True
				colvarFk_Sala.IsPrimaryKey = False
				colvarFk_Sala.IsForeignKey = True
				colvarFk_Sala.IsReadOnly = False
				colvarFk_Sala.ForeignKeyTableName = "E_Sala"
				schema.Columns.Add(colvarFk_Sala)

				Dim colvarFk_Secretario As New TableSchema.TableColumn(schema)
				colvarFk_Secretario.ColumnName = "FK_Secretario"
				colvarFk_Secretario.DataType = DbType.Int32
				colvarFk_Secretario.MaxLength = 0
				colvarFk_Secretario.AutoIncrement = False
				colvarFk_Secretario.IsNullable = True
				colvarFk_Secretario.IsPrimaryKey = False
				colvarFk_Secretario.IsForeignKey = True
				colvarFk_Secretario.IsReadOnly = False
				colvarFk_Secretario.ForeignKeyTableName = "E_Secretario"
				schema.Columns.Add(colvarFk_Secretario)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "M_Turma"
				schema.Columns.Add(colvarFk_Turma)

				' Hora is a plain string column kept apart from the DateTime column Data, and this
				' layer applies no format check to it.
				Dim colvarHora As New TableSchema.TableColumn(schema)
				colvarHora.ColumnName = "Hora"
				colvarHora.DataType = DbType.String
				colvarHora.MaxLength = 0
				colvarHora.AutoIncrement = False
				colvarHora.IsNullable = True
				colvarHora.IsPrimaryKey = False
				colvarHora.IsForeignKey = False
				colvarHora.IsReadOnly = False
				schema.Columns.Add(colvarHora)

				Dim colvarNomeFicheiroAnexo As New TableSchema.TableColumn(schema)
				colvarNomeFicheiroAnexo.ColumnName = "NomeFicheiroAnexo"
				colvarNomeFicheiroAnexo.DataType = DbType.String
				colvarNomeFicheiroAnexo.MaxLength = 0
				colvarNomeFicheiroAnexo.AutoIncrement = False
				colvarNomeFicheiroAnexo.IsNullable = True
				colvarNomeFicheiroAnexo.IsPrimaryKey = False
				colvarNomeFicheiroAnexo.IsForeignKey = False
				colvarNomeFicheiroAnexo.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiroAnexo)

				' Nullable Int32 like the foreign keys, but its property keeps NULL as Nothing
				' instead of mapping it to 0.
				Dim colvarNumAta As New TableSchema.TableColumn(schema)
				colvarNumAta.ColumnName = "NumAta"
				colvarNumAta.DataType = DbType.Int32
				colvarNumAta.MaxLength = 0
				colvarNumAta.AutoIncrement = False
				colvarNumAta.IsNullable = True
				colvarNumAta.IsPrimaryKey = False
				colvarNumAta.IsForeignKey = False
				colvarNumAta.IsReadOnly = False
				schema.Columns.Add(colvarNumAta)

				' Stores the finished schema as this type's BaseSchema and registers it with the
				' provider under the table name. After this, IsSchemaInitialized stops further
				' builds.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("E_EquipaPedagogicaActas", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table on each call. Going through Schema guarantees the
		''' schema is built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EquipaPedagogicaActas")> _
		Public Property Pk_EquipaPedagogicaActas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaActas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquipaPedagogicaActas, value)
			End Set
		End Property

		<XmlAttribute("Acta")> _
		Public Property Acta() As String
			Get
				Return GetColumnValue(Of String)(Columns.Acta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Acta, value)
			End Set
		End Property

		''' <summary>
		''' NULL comes back as False, so a row with no stored ActaBloqueada reads the same as one
		''' stored as False. The setter always writes True or False, never NULL.
		''' </summary>
		<XmlAttribute("ActaBloqueada")> _
		Public Property ActaBloqueada() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ActaBloqueada)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ActaBloqueada, value)
			End Set
		End Property

		''' <summary>
		''' Get tests the raw column for NULL. Set False writes NULL, and set True writes False only
		''' when the column is NULL, so a stored True is left as it is. XmlIgnore keeps this helper
		''' out of XML output.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActaBloqueadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ActaBloqueada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ActaBloqueada)
				If Not value Then
					SetColumnValue(Columns.ActaBloqueada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ActaBloqueada, False)
				End If
			End Set
		End Property

		''' <summary>
		''' No HasValue companion is defined here, since Byte() is a reference type that can hold
		''' Nothing directly.
		''' </summary>
		<XmlAttribute("Anexo")> _
		Public Property Anexo() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Anexo)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Anexo, value)
			End Set
		End Property

		''' <summary>
		''' NULL is reported as the fixed placeholder DateTime built here. A stored value equal to
		''' it cannot be told apart from NULL without DataHasValue.
		''' </summary>
		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL Data writes the same placeholder DateTime the getter returns.
		''' Setting False clears the column to NULL whatever it held.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, e.g. a row with FK_Presidente NULL gives Fk_Presidente = 0. The setter
		''' stores the Integer as given, so assigning 0 writes 0, not NULL.
		''' </summary>
		<XmlAttribute("Fk_Presidente")> _
		Public Property Fk_Presidente() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Presidente)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Presidente, value)
			End Set
		End Property

		''' <summary>
		''' Clears FK_Presidente to NULL on False. On True it writes 0 only if the column is NULL,
		''' leaving an existing key such as 5 unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PresidenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Presidente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Presidente)
				If Not value Then
					SetColumnValue(Columns.Fk_Presidente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Presidente, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping as Fk_Presidente, applied to FK_Sala.
		''' </summary>
		<XmlAttribute("Fk_Sala")> _
		Public Property Fk_Sala() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sala, value)
			End Set
		End Property

		''' <summary>
		''' Through these properties, setting this to False is the only way to write NULL into
		''' FK_Sala, because the Fk_Sala setter takes a non-nullable Integer.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SalaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala)
				If Not value Then
					SetColumnValue(Columns.Fk_Sala, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sala, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads FK_Secretario with NULL mapped to 0, so check Fk_SecretarioHasValue before
		''' treating 0 as a stored key.
		''' </summary>
		<XmlAttribute("Fk_Secretario")> _
		Public Property Fk_Secretario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Secretario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Secretario, value)
			End Set
		End Property

		''' <summary>
		''' Setting True twice has no further effect: the second call finds a non-NULL value and
		''' writes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SecretarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Secretario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Secretario)
				If Not value Then
					SetColumnValue(Columns.Fk_Secretario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Secretario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' FK_Turma, with NULL read as 0, following the pattern of the other three foreign keys.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' Mirrors the other HasValue setters: False writes NULL, and True fills 0 only into a NULL
		''' FK_Turma.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string pass-through for Hora, with no default substituted for NULL here.
		''' </summary>
		<XmlAttribute("Hora")> _
		Public Property Hora() As String
			Get
				Return GetColumnValue(Of String)(Columns.Hora)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Hora, value)
			End Set
		End Property

		''' <summary>
		''' Stored and read on its own, separately from the Anexo bytes; nothing in this class keeps
		''' the two in step.
		''' </summary>
		<XmlAttribute("NomeFicheiroAnexo")> _
		Public Property NomeFicheiroAnexo() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFicheiroAnexo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiroAnexo, value)
			End Set
		End Property

		' The minute's number is read as stored, Nothing when NULL (ActasService.DaActaEquipaPedagogica tests Is Nothing).
		<XmlAttribute("NumAta")> _
		Public Property NumAta() As Nullable(Of Integer)
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumAta)
			End Get
			Set(ByVal value As Nullable(Of Integer))
				' Assigning Nothing writes NULL directly, which has the same effect as setting
				' NumAtaHasValue to False.
				SetColumnValue(Columns.NumAta, value)
			End Set
		End Property

		''' <summary>
		''' The getter is equivalent to NumAta.HasValue. On True a NULL NumAta becomes 0, while an
		''' existing number such as 3 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumAtaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumAta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumAta)
				If Not value Then
					SetColumnValue(Columns.NumAta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumAta, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position-based like all the accessors below, so index 0 must stay the key column as
		''' added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_EquipaPedagogicaActasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ActaBloqueadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PresidenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SalaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SecretarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property HoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroAnexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11 is the last column added. Inserting a column anywhere before NumAta in
		''' GetTableSchema would shift this index and every other later one.
		''' </summary>
		Public Shared ReadOnly Property NumAtaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists only because a VB Structure needs at least one instance member. The shared
		''' strings hold the database column names, e.g. Columns.Fk_Presidente is FK_Presidente,
		''' which the properties pass to GetColumnValue and SetColumnValue.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EquipaPedagogicaActas As String = "PK_EquipaPedagogicaActas"
			Public Shared Acta As String = "Acta"
			Public Shared ActaBloqueada As String = "ActaBloqueada"
			Public Shared Anexo As String = "Anexo"
			Public Shared Data As String = "Data"
			Public Shared Fk_Presidente As String = "FK_Presidente"
			Public Shared Fk_Sala As String = "FK_Sala"
			Public Shared Fk_Secretario As String = "FK_Secretario"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Hora As String = "Hora"
			Public Shared NomeFicheiroAnexo As String = "NomeFicheiroAnexo"
			Public Shared NumAta As String = "NumAta"
		End Structure
#End Region
	End Class
End Namespace
