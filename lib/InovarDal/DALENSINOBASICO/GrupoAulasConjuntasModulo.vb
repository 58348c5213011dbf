Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_GrupoAulasConjuntasModulos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class GrupoAulasConjuntasModulo
		Inherits ActiveRecord(Of GrupoAulasConjuntasModulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built before defaults are applied, and MarkNew
		''' makes a later save insert a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs, so the
		''' columns start without defaults.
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
		''' Loads the row whose primary key equals keyID. This constructor doesn't call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. columnName should be a stored name such as those in Columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter go through here, so the schema is built the
		''' first time the class is used.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the schema for P_GrupoAulasConjuntasModulos once, guarded by IsSchemaInitialized,
		''' and registers it with the SubSonicProviderEnsinoBasico provider. The order of the Add
		''' calls sets the indexes 0 to 2 read by the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_GrupoAulasConjuntasModulos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_GrupoAulasConjuntasModulos As New TableSchema.TableColumn(schema)
				colvarPk_GrupoAulasConjuntasModulos.ColumnName = "PK_GrupoAulasConjuntasModulos"
				colvarPk_GrupoAulasConjuntasModulos.DataType = DbType.Int32
				colvarPk_GrupoAulasConjuntasModulos.MaxLength = 0
				' The primary key is generated by the database and is not nullable.
				colvarPk_GrupoAulasConjuntasModulos.AutoIncrement = True
				colvarPk_GrupoAulasConjuntasModulos.IsNullable = False
				colvarPk_GrupoAulasConjuntasModulos.IsPrimaryKey = True
				colvarPk_GrupoAulasConjuntasModulos.IsForeignKey = False
				colvarPk_GrupoAulasConjuntasModulos.IsReadOnly = False
				schema.Columns.Add(colvarPk_GrupoAulasConjuntasModulos)

				Dim colvarFk_OfertaModuloProfessor As New TableSchema.TableColumn(schema)
				colvarFk_OfertaModuloProfessor.ColumnName = "FK_OfertaModuloProfessor"
				colvarFk_OfertaModuloProfessor.DataType = DbType.Int32
				colvarFk_OfertaModuloProfessor.MaxLength = 0
				colvarFk_OfertaModuloProfessor.AutoIncrement = False
				colvarFk_OfertaModuloProfessor.IsNullable = True
				colvarFk_OfertaModuloProfessor.IsPrimaryKey = False
				' Not declared as a foreign key, so the schema records no relation for this
				' column.
				colvarFk_OfertaModuloProfessor.IsForeignKey = False
				colvarFk_OfertaModuloProfessor.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaModuloProfessor)

				Dim colvarGrupo As New TableSchema.TableColumn(schema)
				colvarGrupo.ColumnName = "Grupo"
				' Unlike the Int32 Grupo of P_GrupoAulasConjuntas, Grupo here is a string column.
				colvarGrupo.DataType = DbType.String
				colvarGrupo.MaxLength = 0
				colvarGrupo.AutoIncrement = False
				colvarGrupo.IsNullable = True
				colvarGrupo.IsPrimaryKey = False
				colvarGrupo.IsForeignKey = False
				colvarGrupo.IsReadOnly = False
				schema.Columns.Add(colvarGrupo)

				' BaseSchema is set before registering with the provider, so the Schema getter
				' won't rebuild it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_GrupoAulasConjuntasModulos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_GrupoAulasConjuntasModulos")> _
		Public Property Pk_GrupoAulasConjuntasModulos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_GrupoAulasConjuntasModulos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_GrupoAulasConjuntasModulos, value)
			End Set
		End Property

		<XmlAttribute("Fk_OfertaModuloProfessor")> _
		Public Property Fk_OfertaModuloProfessor() As Integer
			Get
				' NULL reads as 0, so a caller can't tell a NULL from a stored 0 without
				' Fk_OfertaModuloProfessorHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaModuloProfessor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaModuloProfessor, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Setting it False clears the column to NULL. Setting it True stores 0
		''' only if the column is NULL, so an existing value such as 12 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaModuloProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaModuloProfessor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaModuloProfessor)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaModuloProfessor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaModuloProfessor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Grupo")> _
		Public Property Grupo() As String
			Get
				' Returns the stored string as it is, so a NULL column comes back as Nothing
				' rather than a substitute value. No GrupoHasValue companion exists for this
				' column.
				Return GetColumnValue(Of String)(Columns.Grupo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Grupo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_GrupoAulasConjuntasModulosColumn() As TableSchema.TableColumn
			Get
				' Index 0 assumes the primary key stays the first column added in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaModuloProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property GrupoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Keeps the stored column names used by the accessors. x is there because a Visual Basic
		''' structure needs at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_GrupoAulasConjuntasModulos As String = "PK_GrupoAulasConjuntasModulos"
			Public Shared Fk_OfertaModuloProfessor As String = "FK_OfertaModuloProfessor"
			Public Shared Grupo As String = "Grupo"
		End Structure
#End Region
	End Class
End Namespace
