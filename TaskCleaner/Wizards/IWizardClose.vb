' Defines the Finish callback that CleanupProcessView calls when its cleanup thread ends.
Namespace Wizards

#Region "Interface"
    Interface IWizardClose
        Sub Finish()
    End Interface
#End Region

End Namespace
