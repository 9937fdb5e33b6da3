Imports FastFinderCommons
Imports FastFinderCommons.Configuration

Partial Public Class ConfigForm
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxDateinamensAssistet As System.Windows.Forms.GroupBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents ShowPassword As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox

    Private DefaultUserFont As Font


    ''' <summary>
    ''' This one statement declares six fields; Friend, WithEvents and As StatusLabel apply to each
    ''' of lbb1 to lbb6.
    ''' </summary>
    Friend WithEvents lbb1, lbb2, lbb3, lbb4, lbb5, lbb6 As StatusLabel
    ''' <summary>
    ''' This field is not WithEvents, so Handles clauses cannot bind to any events of DLM;
    ''' AddHandler would be needed instead.
    ''' </summary>
    Private DLM As FastFinderCommons.DLM

End Class
