Imports Seldevio.Calbevio.Suitcheck

Namespace Seldevio.Calbevio.Suitcheck

''' <summary>
''' This "delegate" will be called by firmware/configuration/datafile loading
''' functions to report progress
''' </summary>
''' <param name="sender">object that initiated the event</param>
''' <param name="PercentDone">indicates the % that has been loaded so far [0, ..., 100]</param>
Public Delegate Sub FileProgressHandler(ByVal sender As Object, ByVal PercentDone As Integer)

End Namespace
