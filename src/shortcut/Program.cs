// The entry point: runs the program's _Main.
static class Program
{
    static void Main() => _SmallBasicProgram._Main();
}
