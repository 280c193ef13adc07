// The start the compiled program lacks: it only has _Main.
static class Program
{
    static void Main() => _SmallBasicProgram._Main();
}
