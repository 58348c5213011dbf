' Under Mono the test host crashes now and then when several test classes load TalroZo's types at the
' same time, so the classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
