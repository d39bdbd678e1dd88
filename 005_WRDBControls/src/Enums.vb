''' <summary>
''' State of a CollapsibleSplitter: at rest collapsed or expanded, or animating toward one of them.
''' </summary>
Public Enum SplitterState
    Collapsed
    Expanded
    Collapsing
    Expanding
End Enum

''' <summary>
''' How a CollapsibleSplitter paints its bar: Default a flat bar, XP a bar with a raised border.
''' </summary>
Public Enum VisualStyles
    [Default]
    XP
End Enum
