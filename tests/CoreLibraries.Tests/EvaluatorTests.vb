Imports CREvaluator.CREvaluationCode

Public Class EvaluatorTests
    ' The server compiles the generated source with the project's VB CodeDom; here the SDK's VB
    ' compiler does that step.
    Private Shared Sub CompileVB(ByVal sourceFile As String, ByVal outputFile As String)
        ' The library names its files with "\", which the compiler refuses; it works on copies.
        Dim source As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".vb")
        Dim output As String = Path.ChangeExtension(source, ".dll")
        File.Copy(sourceFile, source)
        Dim dotnetRoot As String = Environment.GetEnvironmentVariable("DOTNET_ROOT")
        If String.IsNullOrEmpty(dotnetRoot) Then dotnetRoot = "/usr/share/dotnet"
        Dim vbc As String = Directory.GetFiles(Path.Combine(dotnetRoot, "sdk"), "vbc.dll", SearchOption.AllDirectories).First(Function(f) f.Contains("bincore"))
        Dim fw As String = "/usr/lib/mono/4.5/"
        Dim psi As New ProcessStartInfo("dotnet", String.Format("""{0}"" -nologo -noconfig -nostdlib -target:library ""-out:{1}"" -r:{2}mscorlib.dll -r:{2}System.dll -vbruntime:{2}Microsoft.VisualBasic.dll ""{3}""", vbc, output, fw, source))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using p As Process = Process.Start(psi)
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Assert.True(p.ExitCode = 0, text)
        End Using
        File.Copy(output, outputFile, True)
        File.Delete(source)
        File.Delete(output)
    End Sub

    <Fact>
    Public Sub FunctionIsEvaluatedOnTestRows()
        Dim cache As String = Path.Combine(Path.GetTempPath(), "creval_" & Guid.NewGuid.ToString("N")) & "/"
        Directory.CreateDirectory(cache)
        Try
            Dim build As New CREvaluatorFunctions(cache, 7)
            build.FunctionName = "AddTax"
            build.ReturnType = "Decimal"
            build.AddParameter("amount", "Decimal")
            build.AddParameter("rate", "Decimal")
            build.Code = "Return Math.Round(amount * (1 + rate), 2)"
            build.BuildCode()
            Assert.True(build.WriteInterface())
            CompileVB(build.VBFileName, build.OutputFilename)

            Dim row As New CREvalParamCollection
            row.Add(New CREvalParam("amount", "Decimal")).TestValue = 10D
            row.Add(New CREvalParam("rate", "Decimal")).TestValue = 0.2D
            Dim rows As New CREvalTestDataCollection
            rows.Add(row)

            Dim eval As New CREvaluatorFunctions(cache, 7)
            Assert.True(eval.ReadInterface())
            eval.TestData = rows
            eval.Evaluate()
            Assert.Equal(12D, CDec(eval.TestData(0).ReturnValue))
        Finally
            Directory.Delete(cache, True)
        End Try
    End Sub

    <Fact>
    Public Sub CodeStoreItemIsSavedAndReplaced()
        Dim store As String = Path.Combine(Path.GetTempPath(), "CRCs_" & Guid.NewGuid.ToString("N") & ".xml")
        Try
            Dim item As New CREvaluatorInterface
            item.FunctionName = "Twice"
            item.ReturnType = "Integer"
            item.AddParameter("x", "Integer")
            item.Code = "Return x * 2"
            Assert.True(New CRCodeStoreFunctions(store, 30).CreateOrReplaceCodeStoreItem(item))
            item.Code = "Return x + x"
            Assert.True(New CRCodeStoreFunctions(store, 30).CreateOrReplaceCodeStoreItem(item))

            Dim fns As New CRCodeStoreFunctions(store, 30)
            Assert.True(fns.LoadCodeStoreItems())
            Assert.Equal(1, fns.CodeStoreItems.FunctionCount())
            Dim back As CREvaluatorInterface = fns.CodeStoreItems.ItemData("Twice")
            Assert.Equal("Return x + x", back.Code)
            Assert.Equal("x", back.Params(0).ParameterName)
            ' The store window says "Function not found" for a name the store lacks.
            Assert.Null(fns.CodeStoreItems.ItemData("Thrice"))
        Finally
            File.Delete(store)
        End Try
    End Sub
End Class
