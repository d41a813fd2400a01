Imports System.Text
Imports BradaVex.BradaVex
Imports CRFs.CRStructure
Imports LanraTor.LanraTor
Imports CRHash

Namespace AldaZo
Partial Public Class CRCompiler

    ''' <summary>
    ''' Builds the whole source of the generated class by filling templates in a fixed order. Every
    ''' block lands in the output as it is appended, so moving a block moves that code inside the
    ''' generated class. Both DirectCasts below require s to be a PGCPCRObjectIcon, or the build
    ''' throws InvalidCastException.
    ''' </summary>
    Private Function BuildPGCPClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

        Dim Indent As String = "							"

        Dim Parameters As New CRParametersCollection
        Dim fs As FileStructure

        Dim sb As New StringBuilder
        ' Every block is followed by a line break, so consecutive templates never run together on
        ' one line.
        Dim t As String = vbNewLine
        Dim fc As New SQLBuilder(s)

        'clear all class fields that have already been declared
        'add the variable names to the parameter collection
        'and merge the parameters with the QC code
        'and append into the string builder

        Dim c As CRCodeItem = cs.ItemData("TextClassHeader")
        Dim x As String

        ' One collection is cleared and refilled for each template, so a placeholder left over
        ' from an earlier block never reaches the next Replace.
        Parameters.Clear()

        ' Parameters is detached before the collection is rebuilt and attached again just before
        ' Replace.
        pf.Parameters = Nothing


        Parameters.Add(New CRParameter("ALIAS", s.Alias))
        Parameters.Add(New CRParameter("DESCRIPTION", s.Name))
        Parameters.Add(New CRParameter("JOBNAME", JobName))

        pf.Parameters = Parameters

        x = pf.Replace(c.GetCode)

        sb.Append(x & t)


        'Loop throught the files and all fields are declared in the class
        'The class is declared in the application layer of the Administrtor
        'Each file with the same name defined as MainFile Alias is converted into one class
        'The class implements IDisposable so it can be treated in the Application layer as
        'a disposabe object to get a little bit of resource management. When the class is 
        'instantiates at least once it is automatically added to the ConnectionManager and
        'the connection to the datasource is established. At the end of the execution of the
        'class cleanup is done and all connections are discarded.

        Dim fs1 As CRFs.CRStructure.CRFileStructure = ExtractFileStructure(CType(s, CRObjectIcon))

        ' One declaration is emitted per field. A source with no fields still yields a class, just
        ' with no field members.
        For Each fs In fs1
            Parameters.Clear()

            pf.Parameters = Nothing

            c = cs.ItemData("GenericFieldDeclaration")
            Parameters.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            Parameters.Add(New CRParameter("FLDTYPE", fs.MapDataTypeToVB))

            pf.Parameters = Parameters

            x = pf.Replace(c.GetCode)
            sb.Append(x & t)

        Next

        c = cs.ItemData("TextClassNew")

        sb.Append(c.GetCode & t)

        c = cs.ItemData("TextClassInitializeHeader")

        Parameters.Clear()
        pf.Parameters = Nothing

        Parameters.Add(New CRParameter("JOBNAME", JobName))

        pf.Parameters = Parameters

        x = pf.Replace(c.GetCode)

        sb.Append(x & t)

        'now declare the keys and set the parameters
        'When a getbykey is called this will automatically add the connection for the datasource

        Parameters.Clear()
        pf.Parameters = Nothing

        fs1 = ExtractFileStructure(CType(s, CRObjectIcon))

        ' Each field passes its key flag, size and decimals into the initializer, and these are
        ' converted to text by ToString.
        For Each fs In fs1
            Parameters.Clear()
            pf.Parameters = Nothing

            c = cs.ItemData("TextClassInitializeFields")

            Parameters.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            Parameters.Add(New CRParameter("FLDTYPE", fs.MapDataTypeToVB))
            Parameters.Add(New CRParameter("FLDISKEY", fs.IsKey.ToString))
            Parameters.Add(New CRParameter("FLDSIZE", fs.ColumnSize.ToString))
            Parameters.Add(New CRParameter("FLDDEC", fs.ColumnDecs.ToString))

            pf.Parameters = Parameters

            x = pf.Replace(c.GetCode)
            sb.Append(x & t)
        Next

        Parameters.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("PGCPClassInitializeFooter")

        Parameters.Clear()
        pf.Parameters = Nothing

        Parameters.Add(New CRParameter("JOBNAME", JobName))
        Parameters.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = Parameters

        x = pf.Replace(c.GetCode)

        sb.Append(x & t)

        Parameters.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("TextClassCleanup")


        Parameters.Clear()
        pf.Parameters = Nothing

        Parameters.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = Parameters

        x = pf.Replace(c.GetCode)

        sb.Append(x & t)

        Parameters.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("TextClassSetWriteKey")
        ' Templates appended without Replace go in as written, so any placeholder inside them
        ' stays in the generated source unchanged.
        sb.Append(c.GetCode & t)

        c = cs.ItemData("TextClassClear")
        sb.Append(c.GetCode & t)

        'Here we need to add the generic functions for all classes
        'These are GetValue, SetValue, GetCaption(by fieldname, by Index), GetMaxLength(by fieldname, by Index)
        'GetCount, GetIndex(by fieldname), GetFieldname(by index)

        c = cs.ItemData("TextClassGenericFunctions")
        sb.Append(c.GetCode & t)

        'GetValue property building block

        fs1 = ExtractFileStructure(CType(s, CRObjectIcon))

        For Each fs In fs1
            Parameters.Clear()
            pf.Parameters = Nothing

            c = cs.ItemData("GenericFieldProperties")

            Parameters.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            Parameters.Add(New CRParameter("FLDTYPE", fs.MapDataTypeToVB))

            pf.Parameters = Parameters

            x = pf.Replace(c.GetCode)
            sb.Append(x & t)

        Next

        'Add the ReadHeader sub
        c = cs.ItemData("TextClassReadHeader")

        sb.Append(c.GetCode & t)

        fs1 = ExtractFileStructure(CType(s, CRObjectIcon))

        ' Each field is reset to the default value for its mapped type before a read starts.
        For Each fs In fs1
            Parameters.Clear()
            pf.Parameters = Nothing

            c = cs.ItemData("GenericFieldInitialize")

            Parameters.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            Parameters.Add(New CRParameter("INITVAL", fs.MapDataTypeToDefaultValue))

            pf.Parameters = Parameters

            x = pf.Replace(c.GetCode)
            sb.Append(x & t)

        Next

        Parameters.Clear()
        pf.Parameters = Nothing


        c = cs.ItemData("TextClassBeginRead")
        sb.Append(c.GetCode & t)

        fs1 = ExtractFileStructure(CType(s, CRObjectIcon))

        For Each fs In fs1
            Parameters.Clear()
            pf.Parameters = Nothing

            c = cs.ItemData("TextClassGetFieldCode")

            Parameters.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            Parameters.Add(New CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))

            ' In the generated code, a type with index 0 is compared with VB's Is, which compares
            ' references. Every other type uses =, which compares values. Changing this changes
            ' how the generated read code tests a field's value.
            If fs.MapDataTypeToIndex = eDataTypeIndex.iStringDataType Then
                Parameters.Add(New CRParameter("COMPARETYPE", "Is"))
            Else
                Parameters.Add(New CRParameter("COMPARETYPE", "="))
            End If

            pf.Parameters = Parameters

            x = pf.Replace(c.GetCode)
            sb.Append(x & t)

        Next

        Parameters.Clear()
        pf.Parameters = Nothing


        c = cs.ItemData("TextClassReadFooter")

        Parameters.Clear()
        pf.Parameters = Nothing

        Parameters.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = Parameters

        x = pf.Replace(c.GetCode)

        sb.Append(x & t)

        Parameters.Clear()
        pf.Parameters = Nothing


        'Add the WriteHeader sub
        c = cs.ItemData("TextClassWriteHeader")

        sb.Append(c.GetCode & t)

        fs1 = ExtractFileStructure(CType(s, CRObjectIcon))

        For Each fs In fs1

            'if the fields datatype is datetime then 
            'we need to add a property bag for the format of the datetime field

            If fs.Datatype = "DateTime" Then

                Parameters.Clear()
                pf.Parameters = Nothing

                c = cs.ItemData("TextClassWriteSetFieldsDateTime")

                Parameters.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
                ' The date format comes from the data source, not the field, so every DateTime
                ' field of this class is written with the same format.
                Parameters.Add(New CRParameter("DATETIMEFORMAT", DirectCast(s, PGCPCRObjectIcon).DateTimeFormat))

                pf.Parameters = Parameters

                x = pf.Replace(c.GetCode)
                sb.Append(x & t)

            Else

                Parameters.Clear()
                pf.Parameters = Nothing

                c = cs.ItemData("TextClassWriteSetFields")

                Parameters.Add(New CRParameter("FLDNAME", fs.AliasColumnName))

                pf.Parameters = Parameters

                x = pf.Replace(c.GetCode)
                sb.Append(x & t)
            End If
        Next

        Parameters.Clear()
        pf.Parameters = Nothing


        c = cs.ItemData("TextClassWriteFooter")

        Parameters.Clear()
        pf.Parameters = Nothing

        Parameters.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = Parameters

        x = pf.Replace(c.GetCode)

        sb.Append(x & t)

        Parameters.Clear()
        pf.Parameters = Nothing

        'Write the RunCommand block with the alias and the command timeout

        c = cs.ItemData("PGCPRunCommand")

        Parameters.Clear()
        pf.Parameters = Nothing

        Parameters.Add(New CRParameter("ALIAS", s.Alias))
        ' The command timeout is inserted as text, so the template decides its unit and where it
        ' is used.
        Parameters.Add(New CRParameter("CMDTIMEOUT", DirectCast(s, PGCPCRObjectIcon).CommandTimeout.ToString))

        pf.Parameters = Parameters

        x = pf.Replace(c.GetCode)

        sb.Append(x & t)

        Parameters.Clear()
        pf.Parameters = Nothing


        ' This must stay last because it closes the generated class. Anything appended after it
        ' would fall outside the class.
        c = cs.ItemData("TextClassEndClass")

        sb.Append(c.GetCode & t)

        Return sb.ToString

    End Function


End Class

End Namespace
