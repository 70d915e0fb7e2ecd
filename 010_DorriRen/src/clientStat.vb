' Client status codes, each carrying its display text in a Description attribute.
Imports System.ComponentModel

Public Enum clientStat
    <Description("New")> X = 1
    <Description("Returning")> R = 2
    <Description("N/A")> N = 3
End Enum
