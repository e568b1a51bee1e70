' Stand-in for the Civil 3D host program: opens a drawing, loads the plug-in and runs one of its
' commands. See README.md for the drawing's format.

Public Module Host

    ''' <summary>mono Civil3D.exe DRAWING PLUGIN.dll COMMAND; returns when the palette is closed.</summary>
    Public Sub Main(args As String())
        Open(args(0))
        RunCommand(args(1), args(2))
        If Application.OpenForms.Count > 0 Then Application.Run(Application.OpenForms(0))
    End Sub

    ''' <summary>
    ''' Reads a drawing and makes it the active document. A line without a colon starts a site;
    ''' "name: x,y,z x,y,z" (or x,y) is a feature line of the site above it, or of none.
    ''' </summary>
    Public Sub Open(drawing As String)
        Dim db As New Database
        Dim site As Site = Nothing
        For Each line In IO.File.ReadAllLines(drawing).Select(Function(l) l.Trim()).Where(Function(l) l <> "")
            Dim parts = line.Split(":"c)
            If parts.Length = 1 Then
                site = New Site With {.Name = line}
                db.Add(site)
            Else
                Dim featureLine As New FeatureLine With {.Name = parts(0).Trim()}
                featureLine.Points.AddRange(parts(1).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(
                    Function(v) v.Split(","c).Select(Function(n) Double.Parse(n, Globalization.CultureInfo.InvariantCulture)).ToArray()))
                Dim id = db.Add(featureLine)
                site?.FeatureLineIds.Add(id)
            End If
        Next
        Core.Application.DocumentManager.MdiActiveDocument = New Document(db)
    End Sub

    ''' <summary>Runs the plug-in's method marked with the command's name.</summary>
    Public Sub RunCommand(plugin As String, command As String)
        ' The plug-in's own dependencies, of whatever version it asks for, are found beside it.
        Dim folder = IO.Path.GetDirectoryName(IO.Path.GetFullPath(plugin))
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim file = IO.Path.Combine(folder, New Reflection.AssemblyName(e.Name).Name & ".dll")
                Return If(IO.File.Exists(file), Reflection.Assembly.LoadFrom(file), Nothing)
            End Function
        Dim method = Reflection.Assembly.LoadFrom(plugin).GetTypes().SelectMany(Function(t) t.GetMethods()).First(
            Function(m) m.GetCustomAttributes(GetType(CommandMethodAttribute), False).Cast(Of CommandMethodAttribute).Any(
                Function(a) a.GlobalName.Equals(command, StringComparison.OrdinalIgnoreCase)))
        method.Invoke(If(method.IsStatic, Nothing, Activator.CreateInstance(method.DeclaringType)), Nothing)
    End Sub

End Module
