Imports System.IO

Namespace Seldevio.Calbevio.Suitcheck
Public Class HelpHelper
	''' <summary>
	''' Looked up in the startup folder.
	''' </summary>
	Private Const HELP_CHM As String = "SuitTester.chm"
	' For the following to work the "Help File (chm) name" has to match the application title

	Public Shared Sub ShowHelpTopicId(ByVal sender As Object, ByVal TopicId As Integer)
		' Obtain applications start up path
		Dim help_file As String = System.Windows.Forms.Application.StartupPath + "\" & HELP_CHM
		' Without the file, the message is all that is shown.
		If Not File.Exists(help_file) Then
			MessageBox.Show("Could not find CHM file")
			Exit Sub
		End If
		' The sender must be a Control or Nothing, or the cast throws.
		System.Windows.Forms.Help.ShowHelp(CType(sender, Control), help_file, HelpNavigator.TopicId, TopicId.ToString())
	End Sub

	Public Shared Sub ShowHelpContents(ByVal sender As Object)
		' Obtain applications start up path
        Dim help_file As String = System.Windows.Forms.Application.StartupPath + "\" & HELP_CHM
		If Not File.Exists(help_file) Then
			MessageBox.Show("Could not find CHM file")
			Exit Sub
		End If
		Help.ShowHelp(CType(sender, Control), help_file, HelpNavigator.TableOfContents)
	End Sub

	Public Shared Sub ShowHelpIndex(ByVal sender As Object)
		' Obtain applications start up path
		Dim help_file As String = System.Windows.Forms.Application.StartupPath + "\" & HELP_CHM
		If Not File.Exists(help_file) Then
			MessageBox.Show("Could not find CHM file")
			Exit Sub
		End If
		System.Windows.Forms.Help.ShowHelpIndex(CType(sender, Control), help_file)
	End Sub

	Public Shared Sub ShowHelpSearch(ByVal sender As Object, ByVal SearchStr As String)
		' Obtain applications start up path
		Dim help_file As String = System.Windows.Forms.Application.StartupPath + "\" & HELP_CHM
		If Not File.Exists(help_file) Then
			MessageBox.Show("Could not find CHM file")
			Exit Sub
		End If
		' Opens the search tab with SearchStr.
		System.Windows.Forms.Help.ShowHelp(CType(sender, Control), help_file, HelpNavigator.Find, SearchStr)
	End Sub
End Class
End Namespace
