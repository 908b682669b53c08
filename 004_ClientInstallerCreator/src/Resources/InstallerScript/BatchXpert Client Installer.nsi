; Client installer of a BatchXpert project: unpacks the SQL Server, GraphPic and BatchXpert
; installers and the project backup into the installation folder and runs the installers there.
; ClientInstallerCreator fills the <...> tokens before makensis builds it.
!addincludedir "<ResourcesDir>"
Name "<ProjectName> Client"
OutFile "<OutputFileName>"
InstallDir "$PROGRAMFILES\BatchXpert Client\<ProjectName>"
RequestExecutionLevel admin

Page directory
Page instfiles

Section "Install"
  SetOutPath "$INSTDIR"
  File "/oname=<SqlInstallerName>" "<SqlInstaller>"
  File "/oname=<GraphPicInstallerName>" "<GraphPicInstaller>"
  File "/oname=<BatchXpertInstallerName>" "<BatchXpertInstaller>"
  File "/oname=<ProjectFileName>" "<ProjectFile>"
  ExecWait '"$INSTDIR\<SqlInstallerName>"'
  ExecWait '"$INSTDIR\<GraphPicInstallerName>"'
  ExecWait '"$INSTDIR\<BatchXpertInstallerName>"'
SectionEnd
