Imports System.ComponentModel

''' <summary>
''' Fills a combo box with an enum's Description texts and maps the choice back to the member's
''' name, which is what appts.sch keeps (apptType "I", clientStat "X").
''' </summary>
Public Class EnumComboBox
    Private ReadOnly combo As ComboBox
    Private ReadOnly enumType As Type

    Public Sub New(ByVal combo As ComboBox, ByVal enumType As Type)
        Me.combo = combo
        Me.enumType = enumType
    End Sub

    Private Function Description(ByVal name As String) As String
        Dim attr = CType(Attribute.GetCustomAttribute(enumType.GetField(name), GetType(DescriptionAttribute)), DescriptionAttribute)
        Return If(attr Is Nothing, name, attr.Description)
    End Function

    ''' <summary>Lists the descriptions in the enum's order, the first one selected.</summary>
    Public Sub setEnumValues()
        combo.DropDownStyle = ComboBoxStyle.DropDownList
        combo.Items.Clear()
        For Each name In [Enum].GetNames(enumType)
            combo.Items.Add(Description(name))
        Next
        If combo.Items.Count > 0 Then combo.SelectedIndex = 0
    End Sub

    ''' <summary>Selects the member with this name; a blank or unknown name keeps the selection.</summary>
    Public Sub SetComboSelected(ByVal name As String)
        If name Is Nothing Then Return
        Dim found = [Enum].GetNames(enumType).FirstOrDefault(Function(n) n.Equals(name.Trim, StringComparison.OrdinalIgnoreCase))
        If found IsNot Nothing Then combo.SelectedItem = Description(found)
    End Sub

    ''' <summary>The name of the selected member ("" when none is selected).</summary>
    Public Function GetComboSelected() As String
        For Each name In [Enum].GetNames(enumType)
            If Description(name) = CStr(combo.SelectedItem) Then Return name
        Next
        Return ""
    End Function
End Class
