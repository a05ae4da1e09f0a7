''' <summary>
''' Assigning or passing this ByVal copies all flows, so edits to a copy never reach the original.
''' </summary>
Public Structure StrFlussi
    Public flussoInterno As Double
    Public flussoInternoParete As Double
    Public flussoInternoSolaio As Double

    Public flussoEsterno As Double
    Public flussoEsternoParete As Double
    Public flussoEsternoSolaio As Double

    Public L2d As Double

    Public PsiIntPar As Double
    Public PsiIntSol As Double
    Public PsiEstPar As Double
    Public PsiEstSol As Double
End Structure

''' <summary>
''' As a Structure, assignment copies every field, but te is still shared between copies.
''' </summary>
Public Structure StrVettToMat
    Public i As Integer 'in e i1 in quanto è un tipo che compare
    Public j As Integer 'anche nell'rc del concio, scritto minuscolo

    Public x0 As Double
    Public y0 As Double
    Public dx As Double
    Public dy As Double

    Public b0 As Integer
    Public b1 As Integer
    Public nLargh As Integer 'numero di celle sfalsate
    Public sX As Integer 'se =1 fatto da sinistra verso a destra, =-1 da destra verso sinistra
    Public sY As Integer 'se =1 fatto dall'alto verso il basso, =-1 dal basso verso l'alto

    ''' <summary>
    ''' Arrays are reference types, so copies of this structure share one te matrix; te stays
    ''' Nothing until assigned.
    ''' </summary>
    Public te As Double(,)
    Public la As Double
End Structure

Public Structure strTrasmMedie
    Public trasmMediaParInt As Double
    Public trasmMediaParEst As Double
    Public trasmMediaSolInt As Double
    Public trasmMediaSolEst As Double
End Structure
