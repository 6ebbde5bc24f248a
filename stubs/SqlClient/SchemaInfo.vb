' Stands in for SQL Server and its client: the schema table of a result set (key and identity columns of its base table).

Friend Module SchemaInfo

    Function TypeName(C As DataColumn) As String
        Dim T = TryCast(C.ExtendedProperties("TypeName"), String)
        If T IsNot Nothing Then Return TypeMap.BaseName(T)
        Select Case Type.GetTypeCode(C.DataType)
            Case TypeCode.Int32 : Return "int"
            Case TypeCode.Int64 : Return "bigint"
            Case TypeCode.Int16 : Return "smallint"
            Case TypeCode.Byte : Return "tinyint"
            Case TypeCode.Boolean : Return "bit"
            Case TypeCode.Decimal : Return "decimal"
            Case TypeCode.Double : Return "float"
            Case TypeCode.Single : Return "real"
            Case TypeCode.DateTime : Return "datetime"
        End Select
        If C.DataType Is GetType(Guid) Then Return "uniqueidentifier"
        If C.DataType Is GetType(Byte()) Then Return "varbinary"
        Return "nvarchar"
    End Function

    Function ReportedName(C As DataColumn) As String
        Dim N = TryCast(C.ExtendedProperties("Name"), String)
        Return If(N, C.ColumnName)
    End Function

    Function SchemaTable(T As DataTable) As DataTable
        Dim S As New DataTable("SchemaTable")
        S.Columns.Add("ColumnName", GetType(String))
        S.Columns.Add("ColumnOrdinal", GetType(Integer))
        S.Columns.Add("ColumnSize", GetType(Integer))
        S.Columns.Add("NumericPrecision", GetType(Short))
        S.Columns.Add("NumericScale", GetType(Short))
        S.Columns.Add("IsUnique", GetType(Boolean))
        S.Columns.Add("IsKey", GetType(Boolean))
        S.Columns.Add("BaseServerName", GetType(String))
        S.Columns.Add("BaseCatalogName", GetType(String))
        S.Columns.Add("BaseColumnName", GetType(String))
        S.Columns.Add("BaseSchemaName", GetType(String))
        S.Columns.Add("BaseTableName", GetType(String))
        S.Columns.Add("DataType", GetType(Type))
        S.Columns.Add("AllowDBNull", GetType(Boolean))
        S.Columns.Add("ProviderType", GetType(Integer))
        S.Columns.Add("IsAliased", GetType(Boolean))
        S.Columns.Add("IsExpression", GetType(Boolean))
        S.Columns.Add("IsIdentity", GetType(Boolean))
        S.Columns.Add("IsAutoIncrement", GetType(Boolean))
        S.Columns.Add("IsRowVersion", GetType(Boolean))
        S.Columns.Add("IsHidden", GetType(Boolean))
        S.Columns.Add("IsLong", GetType(Boolean))
        S.Columns.Add("IsReadOnly", GetType(Boolean))
        S.Columns.Add("ProviderSpecificDataType", GetType(Type))
        S.Columns.Add("DataTypeName", GetType(String))
        S.Columns.Add("AutoIncrementSeed", GetType(Long))
        S.Columns.Add("AutoIncrementStep", GetType(Long))
        S.Columns.Add("DefaultValue", GetType(Object))
        For Each C As DataColumn In T.Columns
            Dim P = C.ExtendedProperties
            Dim R = S.NewRow()
            Dim Sz = CInt(If(P("MaxLength"), C.MaxLength))
            Dim AutoInc = CBool(If(P("AutoIncrement"), C.AutoIncrement))
            Dim AllowNull = CBool(If(P("AllowDBNull"), C.AllowDBNull))
            Dim BaseCol = TryCast(P("BaseColumnName"), String)
            Dim BaseTab = TryCast(P("BaseTableName"), String)
            R("ColumnName") = ReportedName(C)
            R("ColumnOrdinal") = C.Ordinal
            ' A non-string, non-binary column without a known length reports a size of 8 here,
            ' whereas SqlClient gives the storage size of its type, such as 4 for int or 1 for
            ' bit.
            R("ColumnSize") = If(Sz > 0, Sz, If(C.DataType Is GetType(String) OrElse C.DataType Is GetType(Byte()), Integer.MaxValue, 8))
            R("NumericPrecision") = CShort(If(P("Precision"), 255))
            R("NumericScale") = CShort(If(P("Scale"), 255))
            R("IsUnique") = False
            R("IsKey") = CBool(If(P("IsKey"), False))
            R("BaseServerName") = DBNull.Value
            R("BaseCatalogName") = DBNull.Value
            R("BaseColumnName") = If(BaseCol, C.ColumnName)
            ' Whenever a base table is known, its schema is reported as dbo, whatever schema the
            ' table is in on SQL Server.
            R("BaseSchemaName") = If(BaseTab Is Nothing, DBNull.Value, CObj("dbo"))
            R("BaseTableName") = If(BaseTab, DBNull.Value)
            R("DataType") = C.DataType
            R("AllowDBNull") = AllowNull
            R("ProviderType") = CInt(TypeMap.SqlDbTypeOf(C.DataType))
            R("IsAliased") = BaseCol IsNot Nothing AndAlso Not String.Equals(BaseCol, C.ColumnName, StringComparison.OrdinalIgnoreCase)
            R("IsExpression") = BaseTab Is Nothing
            R("IsIdentity") = AutoInc
            R("IsAutoIncrement") = AutoInc
            ' IsRowVersion is always False here, unlike SqlClient, which sets it for rowversion
            ' columns.
            R("IsRowVersion") = False
            R("IsHidden") = False
            R("IsLong") = Sz = -1 OrElse C.DataType Is GetType(Byte())
            R("IsReadOnly") = C.ReadOnly OrElse BaseTab Is Nothing OrElse AutoInc
            R("ProviderSpecificDataType") = C.DataType
            R("DataTypeName") = TypeName(C)
            R("AutoIncrementSeed") = If(AutoInc, -1L, 0L)
            R("AutoIncrementStep") = If(AutoInc, -1L, 1L)
            R("DefaultValue") = DBNull.Value
            S.Rows.Add(R)
        Next
        Return S
    End Function
End Module
