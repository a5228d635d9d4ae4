namespace DaylightAnalysisWizard {
}
