' The program's classes keep process-wide state (data folder, error log writer, InstallState
' beside the test host), so the tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
