' Post-build step for the OleDb stand-in (stubs/OleDb), which replaces the Jet OLE DB provider that
' can't be had off Windows. Usage: dotnet OleDb.Retarget.dll <output folder | assembly> <stand-in dll>
' In the given assembly, or in every assembly of the folder (where the stand-in is copied), the type
' references [System.Data]System.Data.OleDb.* are pointed at the stand-in, and in the assembly given alone
' (just compiled) also the calls of Process.Start(String), at ProcessoStandIn.Processo.Start (xdg-open).
' Assemblies already pointed at it hold no such references any more and are left untouched.
Module Retarget

    Function Main(args As String()) As Integer
        Dim sostituto As String = Path.GetFullPath(args(1))
        Dim nomeSost As AssemblyNameDefinition
        Dim tipiSost As New HashSet(Of String)
        Using asmSost = AssemblyDefinition.ReadAssembly(sostituto)
            nomeSost = asmSost.Name
            For Each t In asmSost.MainModule.Types
                tipiSost.Add(t.FullName)
            Next
        End Using

        Dim files As IEnumerable(Of String)
        Dim cartella As String = Path.GetFullPath(args(0))
        Dim dest As String = ""
        If File.Exists(cartella) Then
            files = {cartella}
            cartella = Path.GetDirectoryName(cartella)
        Else
            dest = Path.Combine(cartella, Path.GetFileName(sostituto))
            If Not File.Exists(dest) OrElse File.GetLastWriteTimeUtc(dest) <> File.GetLastWriteTimeUtc(sostituto) Then
                File.Copy(sostituto, dest, True)
                File.SetLastWriteTimeUtc(dest, File.GetLastWriteTimeUtc(sostituto))
            End If
            files = Directory.GetFiles(cartella, "*.dll").Concat(Directory.GetFiles(cartella, "*.exe"))
        End If

        Dim chiave As Byte() = Text.Encoding.ASCII.GetBytes("System.Data.OleDb")
        Dim errori As Integer = 0
        For Each f In files
            If String.Equals(f, dest, StringComparison.OrdinalIgnoreCase) Then Continue For
            ' Cheap first look in a folder: an assembly without the namespace name in its bytes has nothing to do.
            If dest <> "" AndAlso Not Contiene(File.ReadAllBytes(f), chiave) Then Continue For
            errori += Ritarga(f, {cartella, Path.GetDirectoryName(sostituto)}, nomeSost, tipiSost, dest = "")
        Next
        Return If(errori > 0, 1, 0)
    End Function

    Private Function Ritarga(f As String, cartelle As String(), nomeSost As AssemblyNameDefinition, tipiSost As HashSet(Of String), conStart As Boolean) As Integer
        Dim pdb As String = Path.ChangeExtension(f, ".pdb")
        Dim res As New DefaultAssemblyResolver
        For Each d In cartelle
            res.AddSearchDirectory(d)
        Next
        ' Framework assemblies that are not copied to the output folder (e.g. DataVisualization): Mono's.
        For Each d In {"/usr/lib/mono/4.5", "/usr/lib/mono/4.5/Facades"}
            If Directory.Exists(d) Then res.AddSearchDirectory(d)
        Next
        Dim rp As New ReaderParameters With {.InMemory = True, .AssemblyResolver = res, .ReadSymbols = File.Exists(pdb)}
        Dim m As ModuleDefinition
        Try
            m = ModuleDefinition.ReadModule(f, rp)
        Catch ex As BadImageFormatException
            Return 0
        Catch ex As Exception
            ' Unreadable symbols: go on without them.
            rp.ReadSymbols = False
            Try
                m = ModuleDefinition.ReadModule(f, rp)
            Catch
                Return 0
            End Try
        End Try
        Using m
            Dim tr = m.GetTypeReferences().Where(Function(t) DaRitargare(t)).ToList
            Dim chiamate = If(conStart, m.GetTypes().SelectMany(Function(t) t.Methods).
                Where(Function(md) md.HasBody).SelectMany(Function(md) md.Body.Instructions).Where(Function(i) ChiamaStart(i.Operand)).ToList, New List(Of Cil.Instruction))
            If tr.Count = 0 AndAlso chiamate.Count = 0 Then Return 0

            Dim rif = m.AssemblyReferences.FirstOrDefault(Function(a) a.Name = nomeSost.Name)
            If rif Is Nothing Then
                rif = New AssemblyNameReference(nomeSost.Name, nomeSost.Version)
                m.AssemblyReferences.Add(rif)
            End If
            Dim errori As Integer = 0
            If chiamate.Count > 0 Then
                Dim orig As MethodReference = chiamate(0).Operand
                Dim sost As New MethodReference("Start", orig.ReturnType, New TypeReference("ProcessoStandIn", "Processo", m, rif))
                sost.Parameters.Add(New ParameterDefinition(orig.Parameters(0).ParameterType))
                For Each i In chiamate
                    i.Operand = sost
                Next
            End If
            For Each t In tr
                If t.DeclaringType Is Nothing Then
                    If Not tipiSost.Contains(t.FullName) Then
                        Console.Error.WriteLine("{0}: error OLEDB1: the OleDb stand-in lacks type {1}", f, t.FullName)
                        errori += 1
                    End If
                    t.Scope = rif
                End If
            Next
            ' Every member the assembly calls on the retargeted types must exist in the stand-in.
            For Each mr In m.GetMemberReferences()
                If mr.DeclaringType IsNot Nothing AndAlso mr.DeclaringType.Scope Is rif Then
                    Dim trovato As Object = Nothing
                    Try
                        trovato = mr.Resolve()
                    Catch
                    End Try
                    If trovato Is Nothing Then
                        Console.Error.WriteLine("{0}: error OLEDB2: the OleDb stand-in lacks member {1}", f, mr.FullName)
                        errori += 1
                    End If
                End If
            Next
            Dim wp As New WriterParameters With {.WriteSymbols = rp.ReadSymbols}
            m.Write(f, wp)
            Console.WriteLine("OleDb stand-in: {0} retargeted ({1} types, {2} calls of Process.Start)", Path.GetFileName(f), tr.Count, chiamate.Count)
            Return errori
        End Using
    End Function

    Private Function Contiene(dati As Byte(), chiave As Byte()) As Boolean
        Dim i As Integer = Array.IndexOf(dati, chiave(0))
        While i >= 0 AndAlso i <= dati.Length - chiave.Length
            Dim j As Integer = 1
            While j < chiave.Length AndAlso dati(i + j) = chiave(j)
                j += 1
            End While
            If j = chiave.Length Then Return True
            i = Array.IndexOf(dati, chiave(0), i + 1)
        End While
        Return False
    End Function

    ' A call of System.Diagnostics.Process::Start(System.String).
    Private Function ChiamaStart(op As Object) As Boolean
        Dim mr = TryCast(op, MethodReference)
        Return mr IsNot Nothing AndAlso mr.Name = "Start" AndAlso mr.DeclaringType.FullName = "System.Diagnostics.Process" AndAlso
            mr.Parameters.Count = 1 AndAlso mr.Parameters(0).ParameterType.FullName = "System.String"
    End Function

    ' A type reference in [System.Data] under System.Data.OleDb (nested ones follow their outer type).
    Private Function DaRitargare(t As TypeReference) As Boolean
        While t.DeclaringType IsNot Nothing
            t = t.DeclaringType
        End While
        Dim a = TryCast(t.Scope, AssemblyNameReference)
        Return a IsNot Nothing AndAlso a.Name = "System.Data" AndAlso t.Namespace = "System.Data.OleDb"
    End Function
End Module
