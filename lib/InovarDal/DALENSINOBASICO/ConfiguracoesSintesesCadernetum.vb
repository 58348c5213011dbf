Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ConfiguracoesSintesesCaderneta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfiguracoesSintesesCadernetum
		Inherits ActiveRecord(Of ConfiguracoesSintesesCadernetum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Applies defaults and marks the record new, so it is treated as a fresh row. The loading
		''' constructors skip MarkNew.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Does not call InitSetDefaults. With useDatabaseDefaults False no defaults are applied,
		''' and with True only ForceDefaults supplies them.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper over the base SetDefaults, shared by three of the constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set first, then LoadByKey fills the record from the row with this key.
		''' MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from Columns so its spelling matches the schema, for example
		''' "FK_Turma" rather than the property name Fk_Turma.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of every constructor so the schema exists before any column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is Nothing, which lets CreateQuery and the
		''' typed column properties run before any instance is created.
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
		''' Executes only while IsSchemaInitialized is false. The eleven Add calls below set the
		''' positions 0 to 10 that the typed column properties return by index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name and provider name must match those used in the AddSchema call at
				' the end.
				Dim schema As New TableSchema.Table("M_ConfiguracoesSintesesCaderneta", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment primary key and the only non-nullable column. Its property reads
				' a plain Integer.
				Dim colvarPk_ConfiguracoesSintesesCaderneta As New TableSchema.TableColumn(schema)
				colvarPk_ConfiguracoesSintesesCaderneta.ColumnName = "PK_ConfiguracoesSintesesCaderneta"
				colvarPk_ConfiguracoesSintesesCaderneta.DataType = DbType.Int32
				colvarPk_ConfiguracoesSintesesCaderneta.MaxLength = 0
				colvarPk_ConfiguracoesSintesesCaderneta.AutoIncrement = True
				colvarPk_ConfiguracoesSintesesCaderneta.IsNullable = False
				colvarPk_ConfiguracoesSintesesCaderneta.IsPrimaryKey = True
				colvarPk_ConfiguracoesSintesesCaderneta.IsForeignKey = False
				colvarPk_ConfiguracoesSintesesCaderneta.IsReadOnly = False
				schema.Columns.Add(colvarPk_ConfiguracoesSintesesCaderneta)

				' This and every later column is nullable. Each matching property maps null to 0,
				' False or a fixed date and has a HasValue companion.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

				' Two Boolean flags follow, each stored as a nullable bit and read as False when
				' null.
				Dim colvarSintesesesIntercalaresActivas As New TableSchema.TableColumn(schema)
				colvarSintesesesIntercalaresActivas.ColumnName = "SintesesesIntercalaresActivas"
				colvarSintesesesIntercalaresActivas.DataType = DbType.Boolean
				colvarSintesesesIntercalaresActivas.MaxLength = 0
				colvarSintesesesIntercalaresActivas.AutoIncrement = False
				colvarSintesesesIntercalaresActivas.IsNullable = True
				colvarSintesesesIntercalaresActivas.IsPrimaryKey = False
				colvarSintesesesIntercalaresActivas.IsForeignKey = False
				colvarSintesesesIntercalaresActivas.IsReadOnly = False
				schema.Columns.Add(colvarSintesesesIntercalaresActivas)

				Dim colvarSintesesesFinaisActivas As New TableSchema.TableColumn(schema)
				colvarSintesesesFinaisActivas.ColumnName = "SintesesesFinaisActivas"
				colvarSintesesesFinaisActivas.DataType = DbType.Boolean
				colvarSintesesesFinaisActivas.MaxLength = 0
				colvarSintesesesFinaisActivas.AutoIncrement = False
				colvarSintesesesFinaisActivas.IsNullable = True
				colvarSintesesesFinaisActivas.IsPrimaryKey = False
				colvarSintesesesFinaisActivas.IsForeignKey = False
				colvarSintesesesFinaisActivas.IsReadOnly = False
				schema.Columns.Add(colvarSintesesesFinaisActivas)

				' Six nullable DateTime columns follow, three final and three intercalar. All of
				' them share the same null-to-sentinel-date mapping in their properties.
				Dim colvarDataFinal1 As New TableSchema.TableColumn(schema)
				colvarDataFinal1.ColumnName = "DataFinal1"
				colvarDataFinal1.DataType = DbType.DateTime
				colvarDataFinal1.MaxLength = 0
				colvarDataFinal1.AutoIncrement = False
				colvarDataFinal1.IsNullable = True
				colvarDataFinal1.IsPrimaryKey = False
				colvarDataFinal1.IsForeignKey = False
				colvarDataFinal1.IsReadOnly = False
				schema.Columns.Add(colvarDataFinal1)

				Dim colvarDataFinal2 As New TableSchema.TableColumn(schema)
				colvarDataFinal2.ColumnName = "DataFinal2"
				colvarDataFinal2.DataType = DbType.DateTime
				colvarDataFinal2.MaxLength = 0
				colvarDataFinal2.AutoIncrement = False
				colvarDataFinal2.IsNullable = True
				colvarDataFinal2.IsPrimaryKey = False
				colvarDataFinal2.IsForeignKey = False
				colvarDataFinal2.IsReadOnly = False
				schema.Columns.Add(colvarDataFinal2)

				Dim colvarDataFinal3 As New TableSchema.TableColumn(schema)
				colvarDataFinal3.ColumnName = "DataFinal3"
				colvarDataFinal3.DataType = DbType.DateTime
				colvarDataFinal3.MaxLength = 0
				colvarDataFinal3.AutoIncrement = False
				colvarDataFinal3.IsNullable = True
				colvarDataFinal3.IsPrimaryKey = False
				colvarDataFinal3.IsForeignKey = False
				colvarDataFinal3.IsReadOnly = False
				schema.Columns.Add(colvarDataFinal3)

				Dim colvarDataIntercalar1 As New TableSchema.TableColumn(schema)
				colvarDataIntercalar1.ColumnName = "DataIntercalar1"
				colvarDataIntercalar1.DataType = DbType.DateTime
				colvarDataIntercalar1.MaxLength = 0
				colvarDataIntercalar1.AutoIncrement = False
				colvarDataIntercalar1.IsNullable = True
				colvarDataIntercalar1.IsPrimaryKey = False
				colvarDataIntercalar1.IsForeignKey = False
				colvarDataIntercalar1.IsReadOnly = False
				schema.Columns.Add(colvarDataIntercalar1)

				Dim colvarDataIntercalar2 As New TableSchema.TableColumn(schema)
				colvarDataIntercalar2.ColumnName = "DataIntercalar2"
				colvarDataIntercalar2.DataType = DbType.DateTime
				colvarDataIntercalar2.MaxLength = 0
				colvarDataIntercalar2.AutoIncrement = False
				colvarDataIntercalar2.IsNullable = True
				colvarDataIntercalar2.IsPrimaryKey = False
				colvarDataIntercalar2.IsForeignKey = False
				colvarDataIntercalar2.IsReadOnly = False
				schema.Columns.Add(colvarDataIntercalar2)

				Dim colvarDataIntercalar3 As New TableSchema.TableColumn(schema)
				colvarDataIntercalar3.ColumnName = "DataIntercalar3"
				colvarDataIntercalar3.DataType = DbType.DateTime
				colvarDataIntercalar3.MaxLength = 0
				colvarDataIntercalar3.AutoIncrement = False
				colvarDataIntercalar3.IsNullable = True
				colvarDataIntercalar3.IsPrimaryKey = False
				colvarDataIntercalar3.IsForeignKey = False
				colvarDataIntercalar3.IsReadOnly = False
				schema.Columns.Add(colvarDataIntercalar3)

				' Assigns BaseSchema and registers the schema under the table name, both inside
				' the guard, so later calls reuse this instance.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ConfiguracoesSintesesCaderneta", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema so the table description is built before the query.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer read, since the key column is not nullable.
		''' </summary>
		<XmlAttribute("Pk_ConfiguracoesSintesesCaderneta")> _
		Public Property Pk_ConfiguracoesSintesesCaderneta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ConfiguracoesSintesesCaderneta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ConfiguracoesSintesesCaderneta, value)
			End Set
		End Property

		''' <summary>
		''' A null reads as 0, so use AnoLectivoHasValue to tell a missing year from a stored 0.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True writes 0 only when the column is null and keeps any stored
		''' value, for example null becomes 0 while 5 stays 5.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. The column is "FK_Turma", while the property and XML attribute use
		''' "Fk_Turma".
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
		''' Same rules as AnoLectivoHasValue: False clears to null, and True fills 0 only over a
		''' null.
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
		''' A null reads as False, so False alone does not show whether the flag was ever stored.
		''' </summary>
		<XmlAttribute("SintesesesIntercalaresActivas")> _
		Public Property SintesesesIntercalaresActivas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SintesesesIntercalaresActivas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SintesesesIntercalaresActivas, value)
			End Set
		End Property

		''' <summary>
		''' True over a null stores False, so the flag becomes non-null but stays off.
		''' </summary>
		<XmlIgnore()> _
		Public Property SintesesesIntercalaresActivasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SintesesesIntercalaresActivas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SintesesesIntercalaresActivas)
				If Not value Then
					SetColumnValue(Columns.SintesesesIntercalaresActivas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SintesesesIntercalaresActivas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-False mapping as SintesesesIntercalaresActivas.
		''' </summary>
		<XmlAttribute("SintesesesFinaisActivas")> _
		Public Property SintesesesFinaisActivas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SintesesesFinaisActivas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SintesesesFinaisActivas, value)
			End Set
		End Property

		''' <summary>
		''' False clears to null. True writes False only when nothing is stored.
		''' </summary>
		<XmlIgnore()> _
		Public Property SintesesesFinaisActivasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SintesesesFinaisActivas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SintesesesFinaisActivas)
				If Not value Then
					SetColumnValue(Columns.SintesesesFinaisActivas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SintesesesFinaisActivas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as the fixed date built in the getter, so callers comparing against that
		''' exact value cannot tell it from a stored one without DataFinal1HasValue.
		''' </summary>
		<XmlAttribute("DataFinal1")> _
		Public Property DataFinal1() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFinal1)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFinal1, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column stores the same fixed date the getter returns for null, so reading
		''' DataFinal1 gives the same result before and after. False clears the column to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataFinal1HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFinal1) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFinal1)
				If Not value Then
					SetColumnValue(Columns.DataFinal1, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFinal1, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-fixed-date mapping as DataFinal1.
		''' </summary>
		<XmlAttribute("DataFinal2")> _
		Public Property DataFinal2() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFinal2)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFinal2, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as DataFinal1HasValue: the fixed date is written only over a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataFinal2HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFinal2) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFinal2)
				If Not value Then
					SetColumnValue(Columns.DataFinal2, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFinal2, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-fixed-date mapping as DataFinal1.
		''' </summary>
		<XmlAttribute("DataFinal3")> _
		Public Property DataFinal3() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFinal3)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFinal3, value)
			End Set
		End Property

		''' <summary>
		''' False clears to null. True fills the fixed date only when the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataFinal3HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFinal3) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFinal3)
				If Not value Then
					SetColumnValue(Columns.DataFinal3, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFinal3, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Intercalar dates follow the same mapping as the final dates: null reads as the fixed
		''' date.
		''' </summary>
		<XmlAttribute("DataIntercalar1")> _
		Public Property DataIntercalar1() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataIntercalar1)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataIntercalar1, value)
			End Set
		End Property

		''' <summary>
		''' True over a null stores the fixed date, and an existing date is left unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataIntercalar1HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataIntercalar1) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataIntercalar1)
				If Not value Then
					SetColumnValue(Columns.DataIntercalar1, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataIntercalar1, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-fixed-date mapping as DataIntercalar1.
		''' </summary>
		<XmlAttribute("DataIntercalar2")> _
		Public Property DataIntercalar2() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataIntercalar2)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataIntercalar2, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as DataIntercalar1HasValue.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataIntercalar2HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataIntercalar2) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataIntercalar2)
				If Not value Then
					SetColumnValue(Columns.DataIntercalar2, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataIntercalar2, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as the fixed date, as for the other date columns.
		''' </summary>
		<XmlAttribute("DataIntercalar3")> _
		Public Property DataIntercalar3() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataIntercalar3)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataIntercalar3, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True writes the fixed date only if nothing is stored.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataIntercalar3HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataIntercalar3) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataIntercalar3)
				If Not value Then
					SetColumnValue(Columns.DataIntercalar3, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataIntercalar3, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 is correct because the key column is added first in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracoesSintesesCadernetaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Position 2 matches FK_Turma being the third column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property SintesesesIntercalaresActivasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property SintesesesFinaisActivasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' The date columns occupy positions 5 to 10 in the order they were added: DataFinal1 to
		''' DataFinal3, then DataIntercalar1 to DataIntercalar3.
		''' </summary>
		Public Shared ReadOnly Property DataFinal1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DataFinal2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DataFinal3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property DataIntercalar1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property DataIntercalar2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property DataIntercalar3Column() As TableSchema.TableColumn
			Get
				' Position 10 is the last of the eleven columns. Adding a column before it in
				' GetTableSchema would shift this and every later index.
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used by GetColumnValue, SetColumnValue and LoadByParam. Each must
		''' match the ColumnName set in GetTableSchema character for character.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must have an instance member, so this field exists only to make
			''' Columns valid; the names are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ConfiguracoesSintesesCaderneta As String = "PK_ConfiguracoesSintesesCaderneta"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared SintesesesIntercalaresActivas As String = "SintesesesIntercalaresActivas"
			Public Shared SintesesesFinaisActivas As String = "SintesesesFinaisActivas"
			Public Shared DataFinal1 As String = "DataFinal1"
			Public Shared DataFinal2 As String = "DataFinal2"
			Public Shared DataFinal3 As String = "DataFinal3"
			Public Shared DataIntercalar1 As String = "DataIntercalar1"
			Public Shared DataIntercalar2 As String = "DataIntercalar2"
			Public Shared DataIntercalar3 As String = "DataIntercalar3"
		End Structure
#End Region
	End Class
End Namespace
