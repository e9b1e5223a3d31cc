''' <summary>
''' Page orientation as PrnOrient holds it: 1 portrait, 2 landscape.
''' </summary>
Public Enum ePrtOrient As Short
    Portrait = 1
    Landscape = 2
End Enum
