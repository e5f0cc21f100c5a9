' The program keeps its state in shared globals (connection, project, drawing), so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
