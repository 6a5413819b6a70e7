Option Strict Off
Option Explicit On

Imports DevComponents.DotNetBar
Imports System.Windows.Forms
''' <summary>
''' Empty hooks called by the viewer. Each default leaves the viewer's own behaviour unchanged, so
''' integrators only fill in the hooks they need.
''' </summary>
Friend Module DataStub

    ''' <summary>
    ''' Receives viewer events by channel and number; the default ignores them all.
    ''' </summary>
    Public Sub Data_FLEvent(ByVal ChannelNo As Integer, ByVal EventNumber As Integer, ByVal EventData As IntPtr)


    End Sub

    'Override of Title bar text
    Function Data_GetAppTitle(ByVal CurrentTitle As String) As String
        ' Returning the argument unchanged keeps the viewer's own title.
        Return CurrentTitle
    End Function
    Sub Data_ClearPickMode()
    End Sub
    Sub Data_ShutDown()

    End Sub
    Sub Data_ToolClicked(ByVal e As DevComponents.DotNetBar.ButtonItem)
    End Sub
    Sub Data_UpdateToolStatus(ByVal IsViewingFile As Integer)
    End Sub

    'use the GetRightClickMenu function to add your own commands to the rt Click menu
    Sub Data_GetRightClickMenuInfo(ByVal cmdIndex As Integer, ByRef FLCommand As Integer, ByRef thirdParam As Integer, ByRef MenuString As String, ByRef ImageIndex As Integer)

    End Sub
    'to add right click menus to the TOP of the menu collection, use this function, 
    'DO NOT USE THE GETRIGHTCLICKMENUINFO FUNCTION - that is for items added onto the END of the menu collection
    Sub Data_AddRightClickMenusToList(ByRef MenuList() As Integer)

    End Sub
    'to OVERRIDE the GalriNex right click menu collection with your own menu 
    'collection, set the return value of this function to TRUE and fill out
    'the DefaultMenuList array paramater with your own menu functions
    Function Data_OverrideDefaultRightClickMenuCollection(ByRef DefaultMenuList() As Integer) As Boolean

    End Function
    ''' <summary>
    ''' Called so integrator code can set itself up; the default does nothing.
    ''' </summary>
    Sub Data_Initialize()

    End Sub

    'this sub allows a developer to place their controls in the Options dlg area.
    'They should place them on the argument pnlParentData.
    Sub Data_GetOptions(ByVal pnlParentData As Panel, ByVal btnDataOpt As DevComponents.DotNetBar.ButtonItem)
    End Sub
    'this sub is called right before a user clicks the OK button in the Options Dlg. 
    'You can place your code to pick up UI changes in this sub
    Sub Data_SetOptions()
    End Sub
    'this sub is called right before GalriNex breaks down the Options Dlg. You can place clean up code is this sub
    Sub Data_CloseOptionsDlg()
    End Sub

End Module
