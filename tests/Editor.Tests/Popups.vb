Imports VISEditor.PrideTec

''' <summary>
''' The metadata folder the popup tests read, and what a popup list shows.
''' </summary>
Friend Module Popups

    Private Const Metadata As String =
        "<?xml version=""1.0""?>" & vbCrLf &
        "<ArrayOfMethod>" & vbCrLf &
        "  <Method VISType=""0"" Namespace=""Shop"" asmClass=""Widget"" Name="".ctor"" CanonicalName=""Shop.Widget"" ShortName=""Widget"" IsConstructor=""true"" ReturnType=""Shop.Widget""><TriggerIcon>0</TriggerIcon></Method>" & vbCrLf &
        "  <Method VISType=""0"" Namespace=""Shop"" asmClass=""Widget"" Name=""Paint"" CanonicalName=""Shop.Widget.Paint"" ShortName=""Widget.Paint"" ReturnType=""System.Void""><TriggerIcon>1</TriggerIcon></Method>" & vbCrLf &
        "  <Method VISType=""0"" Namespace=""Shop"" asmClass=""Widget"" Name=""Price"" CanonicalName=""Shop.Widget.Price"" ShortName=""Widget.Price"" ReturnType=""System.Decimal""><TriggerIcon>2</TriggerIcon></Method>" & vbCrLf &
        "  <Method VISType=""0"" Namespace=""Shop"" asmClass=""Gadget"" Name=""Spin"" CanonicalName=""Shop.Gadget.Spin"" ShortName=""Gadget.Spin"" ReturnType=""System.Void""><TriggerIcon>1</TriggerIcon></Method>" & vbCrLf &
        "</ArrayOfMethod>"

    ''' <summary>Writes the metadata into a fresh folder, loads it and hands it to the test.</summary>
    Friend Sub WithMetadata(ByVal test As Action(Of CRCorLibMethods))
        Dim dir As String = Path.Combine(Path.GetTempPath(), "EditorTests" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            File.WriteAllText(Path.Combine(dir, "Shop.xml"), Metadata)
            Dim corlib As New CRCorLibMethods(dir, False)
            corlib.ReadFile(Path.Combine(dir, "Shop.xml"))
            test(corlib)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>The entries a popup list shows, sorted.</summary>
    Friend Function Shown(ByVal list As Object) As String()
        Dim items As New List(Of String)
        For Each item As VISEditor.ValteTia.PopUpTypesList.TriggerListItem In CType(list, ListBox).Items
            items.Add(item.Display)
        Next
        items.Sort()
        Return items.ToArray
    End Function

End Module
