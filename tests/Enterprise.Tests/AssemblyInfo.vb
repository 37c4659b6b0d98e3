Imports Xunit

' The parts keep their state in shared members, settings files beside the program and one database: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
