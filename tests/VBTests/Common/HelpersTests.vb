Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Linq
Imports Sysavia.Common
Imports Sysavia.Common.Data
Imports Sysavia.Common.Logging
Imports Sysavia.Common.XML
Imports Xunit

Namespace CommonTests

    ' HTML, IO, object and XML helpers; CLIProcess; ADOHelper without a server; PropertyChangeTracker.
    Public Class HelpersTests

        ''' <summary>
        ''' One logger is shared by every test in the class; CLIProcess, ADOHelper and TrackChanges
        ''' all take it.
        ''' </summary>
        Private ReadOnly logger As New AdvancedLogger("CommonTests")

        ''' <summary>
        ''' The Name setter raises PropertyChanged with the old and new value even when they are
        ''' equal. Leaving out repeated values is therefore up to the tracker in the last test.
        ''' </summary>
        Public Class Item
            Implements INotifyPropertyChanged
            Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
            Private _name As String
            Public Property Id As Integer
            Public Property Parent As Item
            Public Property Name As String
                Get
                    Return _name
                End Get
                Set(value As String)
                    Dim old = _name
                    _name = value
                    RaiseEvent PropertyChanged(Me, New PropertyValueChangedEventArgs("Name", old, value))
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Each call makes a new folder with a unique name under the temp path, so the tests never
        ''' share files.
        ''' </summary>
        Private Shared Function TempDir() As String
            Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "HelpersTests" & Guid.NewGuid().ToString("N"))).FullName
        End Function

        <Fact>
        Public Sub Html_IO_Object_Xml()
            ' Tags are expected to be removed, including the unclosed "<br" at the end, while the
            ' text between them stays.
            Assert.Equal("Hello world", HtmlFuncs.StripHTMLTags("<p>Hello <b>world</b></p><br"))

            Dim dir = TempDir()
            File.WriteAllText(Path.Combine(dir, "a.txt"), "a")
            Directory.CreateDirectory(Path.Combine(dir, "sub"))
            ' ClearDirectory is expected to delete the files but keep the subfolder.
            IOHelpers.ClearDirectory(dir)
            Assert.Empty(Directory.GetFiles(dir))
            Assert.True(Directory.Exists(Path.Combine(dir, "sub")))

            Dim src As New Item With {.Id = 7, .Name = "src", .Parent = New Item()}
            Dim dst As New Item
            ' Properties for which the predicate returns True are skipped. Name stays Nothing and
            ' Id is copied, while Parent, whose type is the class itself, is left out without
            ' cloneAssociated.
            ObjectFuncs.CloneProperties(src, dst, Function(n) n = "Name")
            Assert.Equal(7, dst.Id)
            Assert.Null(dst.Name)
            Assert.Null(dst.Parent)
            ' With cloneAssociated, Parent is copied as a reference: dst.Parent is the very same
            ' object as src.Parent.
            ObjectFuncs.CloneProperties(src, dst, cloneAssociated:=True)
            Assert.Same(src.Parent, dst.Parent)

            ' The paths carry no prefixes, and the elements sit in a default namespace. The
            ' namespace passed in must therefore apply to every step of "a/b".
            Dim ns As XNamespace = "urn:t"
            Dim x = XElement.Parse("<r xmlns='urn:t'><a><b>1</b><b>2</b></a></r>")
            ' XPathValue gives the first match's value, or the given default when nothing matches.
            ' XPathElements returns Nothing, not an empty sequence, for a path that finds nothing.
            Assert.Equal("1", x.XPathValue(ns, "a/b"))
            Assert.Equal("-", x.XPathValue(ns, "a/c", "-"))
            Assert.Equal(2, x.XPathElements(ns, "a/b").Count())
            Assert.Null(x.XPathElements(ns, "z/b"))
        End Sub

        <Fact>
        Public Sub CLIProcess_CollectsOutputLines()
            ' fullLogPath is set before the run, so the output is also written to that file.
            Dim cli As New CLIProcess(logger) With {.fullLogPath = Path.Combine(TempDir(), "cli.log")}
            ' The shell writes "one" to stdout and "two" to stderr. Both are expected in RcvdFull,
            ' each line ending in a newline.
            cli.RunCommandWaitExit("/bin/sh", "-c ""echo one; echo two 1>&2""", Nothing, Nothing)
            Assert.Contains("one" & Environment.NewLine, cli.RcvdFull)
            Assert.Contains("two" & Environment.NewLine, cli.RcvdFull)
            Assert.Contains("one", File.ReadAllText(cli.fullLogPath))
            Assert.Equal(4, cli.lineCount) ' two lines and the end of each stream
        End Sub

        <Fact>
        Public Sub ADOHelper_NoServer_ErrorReachesCaller()
            ' The port comes from EmailTests.FreePort, and Connect Timeout 2 bounds how long the
            ' failed connect can take.
            Dim ado As New ADOHelper(logger, $"Data Source=127.0.0.1,{EmailTests.FreePort()};Initial Catalog=x;User ID=u;Password=p;Connect Timeout=2")
            ' Any exception reaching the caller is enough for this first call.
            Assert.ThrowsAny(Of Exception)(Function() ado.ExecReader("SELECT @a", {New SqlClient.SqlParameter("@a", 1)}))
            ' The connection left closed is opened again, so the next call meets the same failure.
            Assert.IsType(Of SqlClient.SqlException)(Record.Exception(Function() ado.ExecReader("SELECT 1")))
        End Sub

        <Fact>
        Public Sub ChangeTracker_ListsRealChangesUntilDisposed()
            ' Tracking starts after Name is already "a", so that first value is not recorded as a
            ' change.
            Dim item As New Item With {.Name = "a"}
            Dim tracker = item.TrackChanges(logger)
            item.Name = "b"
            item.Name = "b"
            ' Setting "b" twice records one change, because the second set has equal old and new
            ' values. Nothing appears as empty text after the arrow.
            item.Name = Nothing
            Assert.Equal({"Name: a -> b", "Name: b -> "}, tracker.Changes.Select(Function(c) $"{c.FieldName}: {c.OldValue} -> {c.NewValue}"))
            ' After Dispose the tracker stops recording, so the change to "c" leaves the count at
            ' 2.
            tracker.Dispose()
            item.Name = "c"
            Assert.Equal(2, tracker.Changes.Count())
        End Sub
    End Class
End Namespace
