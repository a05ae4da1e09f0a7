''' <summary>
''' Kind of environment on a side of the bridge, as the code cli.Bint(i) holds it (0, 1, 2). The
''' same codes are drawn blue, green and red by ClsGraf.DefColBrush/DefColPenna for the borders,
''' and ClsGrafC gives the environment numbers the same colours.
''' </summary>
Public Enum TipoAmb
    espost = 0
    caldo = 1
    freddo = 2
End Enum

''' <summary>
''' Kind of interface of the P bridges, compared by ClsGrafP with cli.Bint(i): 0 rigid, 1
''' collaborating, 2 elastic. Values above Rigido are the non-rigid interfaces.
''' </summary>
Public Enum TipoIntfB
    Rigido = 0
    Collaborante = 1
    Elastico = 2
End Enum
