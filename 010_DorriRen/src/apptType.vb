' Appointment kinds, each a one-letter member carrying its display text in a Description
' attribute, numbered 1 to 13.
Imports System.ComponentModel

''' <summary>
''' Numbering starts at 1, so an unset apptType (zero) matches no member.
''' </summary>
Public Enum apptType
    <Description("Individual")> I = 1
    <Description("Fiduciary")> F = 2
    <Description("Corporation")> C = 3
    <Description("Sub-S Corp")> S = 4
    <Description("Partnership")> P = 5
    <Description("Tax Excempt")> T = 6
    <Description("Gift Tax")> G = 7
    <Description("Estate Tax")> E = 8
    <Description("None")> N = 9
    <Description("No Show")> O = 10
    <Description("Planning")> L = 11
    <Description("Audit")> A = 12
    <Description("Follow-up")> U = 13
End Enum
