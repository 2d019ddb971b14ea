Public Class VersionDefTests
    <Fact>
    Public Sub VersionDefCheckWritesTheVariantTablesBesideTheDefinitionsHeader()
        Using b As New Bench(withEcu:=False)
            ' A dot in the folder name must not cut the output names.
            Dim folder = Directory.CreateDirectory(Path.Combine(b.Dir, "headers.v2")).FullName
            Dim defs = Path.Combine(folder, "Definitions.h"), versions = Path.Combine(folder, "versiondefines.h")
            File.WriteAllLines(defs, {"// engine variants", "#define VAR_A", "#define VAR_B"})
            File.WriteAllLines(versions, {"// versiondefines.h", "#define COMMON 5", "#define REMOVED 1", "#ifdef VAR_A", "#define SPEED 10",
                                          "#define ONLY_A", "#else", "#define SPEED 20", "#undef REMOVED", "#endif"})
            Dim f = b.Start()
            b.Answers.Enqueue(defs) : b.Answers.Enqueue(versions)
            b.Click(f.Button11)
            Assert.Equal({"Select Definition-Header File", "Select Header File", "Undef:#undef REMOVED", "Fertig"}, b.Dialogs)
            Dim result = File.ReadAllLines(Path.Combine(folder, "Definitions-result.h"))
            Assert.Equal("ENGINE_TYPE" & vbTab & "VAR_A" & vbTab & "VAR_B" & vbTab & "MARKER" & vbTab & "SEQ_NO", result(1))
            Assert.Contains(Join({"COMMON", "5", "5", "AS", " 2"}, vbTab), result)
            Assert.Contains(Join({"REMOVED", "1", "n", "U", " 3"}, vbTab), result)
            Assert.Contains(Join({"SPEED", "10", "20", "A", " 4"}, vbTab), result)
            Assert.Contains(Join({"ONLY_A", "X", "n", "U", " 5"}, vbTab), result)
            Assert.Contains(Join({"#undef REMOVED", "n", "X", "U", " 6"}, vbTab), result)
            Assert.Contains("#define" & vbTab & "COMMON" & vbTab & "5", File.ReadAllLines(Path.Combine(folder, "Definitions-same-Defines.h")))
            Assert.Equal({"COMMON" & vbTab & "5" & vbTab & "5", "SPEED" & vbTab & "10" & vbTab & "20"}, File.ReadAllLines(Path.Combine(folder, "Definitions-result-same.h")))
            Assert.Equal(18, File.ReadAllLines(Path.Combine(folder, "Definitions-out.h")).Length)
        End Using
    End Sub

    <Fact>
    Public Sub CancellingEitherFileDialogEndsVersionDefCheck()
        Using b As New Bench(withEcu:=False)
            Dim defs = Path.Combine(b.Dir, "Definitions.h")
            File.WriteAllLines(defs, {"#define VAR_A"})
            Dim f = b.Start()
            b.Answers.Enqueue("Cancel")
            b.Click(f.Button11)
            b.Answers.Enqueue(defs) : b.Answers.Enqueue("Cancel")
            b.Click(f.Button11)
            Assert.Equal({"Select Definition-Header File", "Select Definition-Header File", "Select Header File"}, b.Dialogs)
            Assert.False(File.Exists(Path.Combine(b.Dir, "Definitions-out.h")))
        End Using
    End Sub
End Class
