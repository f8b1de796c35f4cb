' The tests share the program's folder and its pclist.txt: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
