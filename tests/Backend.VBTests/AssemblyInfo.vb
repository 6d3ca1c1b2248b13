' Windows Forms and the service's working directory allow one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
