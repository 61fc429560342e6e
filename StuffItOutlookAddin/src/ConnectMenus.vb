Imports Microsoft.Office.Core

''' <summary>
''' The part of Connect that places the add-in's items in the explorer's menus.
''' </summary>
Partial Public Class Connect

    Private Const OPTIONS_MENU_TAG As String = "OptionsMenuTag"
    Private Const HELP_MENU_TAG As String = "HelpMenuTag"

    ''' <summary>
    ''' Adds the Options item to the active explorer's Tools menu, before its built-in Options, and
    ''' the Help item at the end of its Help menu. Both are temporary, so Outlook drops them when it
    ''' closes.
    ''' </summary>
    Private Sub CreateFileMenuButton()
        Dim CommandBarObject As CommandBar
        Dim ButtonIndex As Integer
        Try
            CommandBarObject = GlobalData.OutlookApplicationObject.ActiveExplorer.CommandBars.Item("Tools")
            ButtonIndex = GetIndexOfBuiltOptionInExplorer("Tools", "&Options...")
            OptionsMenuButton = CType(CommandBarObject.Controls.Add(Type:=MsoControlType.msoControlButton, Before:=ButtonIndex, Temporary:=True), CommandBarButton)
            With OptionsMenuButton
                .Caption = "StuffIt Plugins Options..."
                .Tag = OPTIONS_MENU_TAG
                .Visible = True
            End With

            CommandBarObject = GlobalData.OutlookApplicationObject.ActiveExplorer.CommandBars.Item("Help")
            ButtonIndex = CommandBarObject.Controls.Count + 1
            HelpMenuButton = CType(CommandBarObject.Controls.Add(Type:=MsoControlType.msoControlButton, Before:=ButtonIndex, Temporary:=True), CommandBarButton)
            With HelpMenuButton
                .Caption = "StuffIt Plugins Help"
                .Tag = HELP_MENU_TAG
                .Visible = True
            End With
            CommandBarObject = Nothing
        Catch ExceptionObject As Exception
            MsgBox(ExceptionObject.Message, MsgBoxStyle.Information, Constants.AppNameString)
        End Try
    End Sub

End Class
