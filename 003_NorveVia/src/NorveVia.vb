' Declares a callback signature taking a channel number and an event number.
Imports System.Drawing.Printing
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar
Imports System.Data.OleDb


Public Delegate Sub EventCallBack(ByVal ChannelNo As Integer, ByVal EventNumber As Integer)
