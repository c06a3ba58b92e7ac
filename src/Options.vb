'Préférences de SyncMX, conservées dans SyncMX.ini à côté des listes récentes
Public Class Options

#Region "Réglages"
    ''' <summary>
    ''' OptionsLoad and BtOKClick map the combo box by SelectedIndex, so its items must keep this
    ''' order: 0 is DateModification and 1 is TailleFichier.
    ''' </summary>
    Public Enum eCritere
        DateModification
        TailleFichier
    End Enum

    'Chaque champ est une clé de la section Settings de SyncMX.ini
    Public Class clsSettings
        ''' <summary>
        ''' Each public field is found by reflection and saved as an ini key of the same name, so
        ''' renaming a field loses its saved value. A field edited in the form must be Boolean,
        ''' Int32 or eCritere.
        ''' </summary>
        Public Progression As Boolean
        Public IgnoreSymlink As Boolean
        Public TimeOffset As Int32          'Heures
        Public TimeTolerance As Int32       'Secondes
        Public Casse As Boolean
        Public Critere As eCritere
        Public MatchSize As Boolean
        Public AutoShow As Boolean
        Public ShowSize As Boolean
        Public RestoreSize As Boolean
        Public RestoredWidth As Int32
        Public RestoredHeight As Int32
        Public RestoredState As FormWindowState
        Public SavePaths As Boolean
        Public CheckForUpdate As Boolean
        Public LoadRecents As Boolean
        Public ShellIntegration As Boolean
        Public Rule1 As Boolean
        Public Rule2 As Boolean
        Public Rule3 As Boolean
        Public Rule4 As Boolean
    End Class

    Public Shared VgSettings As New clsSettings
    Private Const CmSection As String = "Settings"

    Public Shared Sub LoadSettings()
        Dim VlIni As New StringBuilder(512)

        For Each VlField As Reflection.FieldInfo In GetType(clsSettings).GetFields
            GetPrivateProfileString(CmSection, VlField.Name, "", VlIni, VlIni.Capacity, Application.StartupPath & CgINIFile)
            ' A missing or empty key leaves the field unchanged, so a key absent from an older ini
            ' keeps the field's current value.
            If VlIni.ToString <> "" Then VlField.SetValue(VgSettings, Matching(VlIni.ToString))
        Next
    End Sub

    Public Shared Sub SaveSettings()
        For Each VlField As Reflection.FieldInfo In GetType(clsSettings).GetFields
            ' Every field is written on each save, including those no control edits; enums are
            ' written by name.
            WritePrivateProfileString(CmSection, VlField.Name, VlField.GetValue(VgSettings).ToString, Application.StartupPath & CgINIFile)
        Next
    End Sub
#End Region

#Region "Evénements"
    'Les contrôles portent dans leur Tag le nom du réglage qu'ils éditent
    Public Sub OptionsLoad(ByVal sender As Object, ByVal e As EventArgs)
        For Each VlControl As Control In grpOptions.Controls
            ' The Tag must match a field name exactly, since GetField returns Nothing otherwise.
            If VlControl.Tag Is Nothing Then Continue For
            Dim VlField As Reflection.FieldInfo = GetType(clsSettings).GetField(VlControl.Tag.ToString)
            ' Any tagged control that is neither a CheckBox nor a NumericUpDown is treated as the
            ' criterion ComboBox.
            If TypeOf VlControl Is CheckBox Then
                DirectCast(VlControl, CheckBox).Checked = VlField.GetValue(VgSettings)
            ElseIf TypeOf VlControl Is NumericUpDown Then
                ' The saved number must lie within the control's Minimum and Maximum, or the Value
                ' setter throws.
                DirectCast(VlControl, NumericUpDown).Value = VlField.GetValue(VgSettings)
            Else
                DirectCast(VlControl, ComboBox).SelectedIndex = VlField.GetValue(VgSettings)
            End If
        Next
    End Sub

    Public Sub BtOKClick(ByVal sender As Object, ByVal e As EventArgs)
        For Each VlControl As Control In grpOptions.Controls
            If VlControl.Tag Is Nothing Then Continue For
            Dim VlField As Reflection.FieldInfo = GetType(clsSettings).GetField(VlControl.Tag.ToString)
            If TypeOf VlControl Is CheckBox Then
                VlField.SetValue(VgSettings, DirectCast(VlControl, CheckBox).Checked)
            ElseIf TypeOf VlControl Is NumericUpDown Then
                ' CInt rounds half to even: 2.5 is stored as 2 and 3.5 as 4.
                VlField.SetValue(VgSettings, CInt(DirectCast(VlControl, NumericUpDown).Value))
            Else
                VlField.SetValue(VgSettings, CType(DirectCast(VlControl, ComboBox).SelectedIndex, eCritere))
            End If
        Next
        ' VgSettings changes only here. Cancel closes without reading the controls, so its edits
        ' are dropped.
        SaveSettings()
        Me.Close()
    End Sub

    Public Sub BtCancelClick(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
#End Region

End Class
