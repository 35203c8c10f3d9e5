' WinForms under Mono is not safe when xunit runs test classes on parallel threads.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
