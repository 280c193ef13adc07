using Microsoft.SmallBasic.Library;
using Microsoft.SmallBasic.Library.Internal;
using LitDev;


/// <summary>
/// Collects Start menu shortcuts when the program starts, then writes copies of them into
/// output_folder when the button is clicked.
/// </summary>
internal sealed class _SmallBasicProgram
{
    static Primitive newline;
    static Primitive shortcuts;
    static Primitive shortcuts2;
    static Primitive folders;
    static Primitive i;
    static Primitive folders1;
    static Primitive output_folder;
    static Primitive icons;
    static Primitive applybutton;
    static Primitive oldlog;
    static Primitive feedback;
    static Primitive counter;
    static Primitive target;
    static Primitive args;
    static Primitive folder;
    static Primitive desc;
    static Primitive hotkey;
    static Primitive style;
    static Primitive icon;
    internal static void _Main()
    {
        
        SmallBasicApplication.BeginProgram();
        // Character code 10 starts each new line in the running log.
        newline = Text.GetCharacter((Primitive)10d);
        // The machine-wide Start menu. Only files directly in this folder are listed here;
        // subfolders are handled through folders1.
        shortcuts = File.GetFiles((Primitive)"C:\\ProgramData\\Microsoft\\Windows\\Start Menu\\Programs");
        // The per-user Start menu under the AppData folder, processed in a second pass after the
        // machine-wide list.
        shortcuts2 = File.GetFiles(LDFile.AppDataFolder + (Primitive)"\\Microsoft\\Windows\\Start Menu\\Programs");
        folders = File.GetDirectories(LDFile.AppDataFolder + (Primitive)"\\Microsoft\\Windows\\Start Menu\\Programs");
        folders = LDFile.GetAllDirectories(LDFile.AppDataFolder + (Primitive)"\\Microsoft\\Windows\\Start Menu\\Programs");
        i = (Primitive)1d;
        // Small Basic arrays are indexed from 1, so every loop runs i from 1 to the item count
        // inclusive. An empty array skips the loop.
        while (true)
        {
            if (!Primitive.ConvertToBoolean((i <= Array.GetItemCount(folders)))) {
                break;
            }
            folders1 = Primitive.SetArrayValue(Primitive.GetArrayValue(File.GetFiles(Primitive.GetArrayValue(folders, i)), (Primitive)1d), folders1, i);
            TextWindow.WriteLine(Primitive.GetArrayValue(folders, i));
            i += (Primitive)1d;
        }
        // Must end with a backslash, because shortcut file names are appended to it directly. The
        // folder is not created here.
        output_folder = (Primitive)"D:\\materialos\\new_shortcuts\\";
        // Icon files are looked up here by the target's file name followed by ".ico".
        icons = (Primitive)"D:\\materialos\\icons\\";
        GraphicsWindow.BrushColor = (Primitive)"Black";
        GraphicsWindow.FontBold = (Primitive)"False";
        GraphicsWindow.CanResize = (Primitive)"False";
        GraphicsWindow.Title = (Primitive)"Apply MaterialOS";
        applybutton = Controls.AddButton((Primitive)"Apply!", (Primitive)0d, (Primitive)0d);
        Controls.SetSize(applybutton, GraphicsWindow.Width, (Primitive)25d);
        // ButtonClicked fires for any button in the window. It only ever runs applyicons because
        // this is the only button.
        Controls.ButtonClicked += new SmallBasicCallback(applyicons);
        feedback = Controls.AddMultiLineTextBox((Primitive)0d, (Primitive)25d);
        Controls.SetSize(feedback, GraphicsWindow.Width, GraphicsWindow.Height - (Primitive)25d);
        // Never reset in applyicons, so a second click keeps adding to the same total.
        counter = (Primitive)0d;
        Controls.SetTextBoxText(feedback, (Primitive)"Click 'apply' to start!");
        TextWindow.PauseIfVisible();
        SmallBasicApplication.EndProgram();
    }
    /// <summary>
    /// Runs three identical passes, over the machine-wide shortcuts, the per-user shortcuts and
    /// folders1, and writes one output shortcut per entry.
    /// </summary>
    internal static void applyicons()
    {
        
        i = (Primitive)1d;
        while (true)
        {
            if (!Primitive.ConvertToBoolean((i <= Array.GetItemCount(shortcuts)))) {
                break;
            }
            // The whole log is read and rewritten for each entry, so each step costs more as the
            // text grows.
            oldlog = Controls.GetTextBoxText(feedback);
            target = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), (Primitive)"Target");
            args = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), (Primitive)"Args");
            folder = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), (Primitive)"Folder");
            desc = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), (Primitive)"Desc");
            hotkey = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), (Primitive)"HotKey");
            style = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), (Primitive)"Style");
            // For a target such as C:\Tools\app.exe, this checks for icons +
            // LDFile.GetFile(target) + ".ico". A shortcut whose target has the same file name as
            // another gets the same icon.
            if (Primitive.ConvertToBoolean(LDFile.Exists(icons + LDFile.GetFile(target) + (Primitive)".ico"))) {
                icon = icons + LDFile.GetFile(target) + (Primitive)".ico";
                Controls.SetTextBoxText(feedback, oldlog + newline + (Primitive)"Applied icon for " + LDFile.GetFile(Primitive.GetArrayValue(shortcuts, i)));
            }
            else {
                // With no matching icon file, the original shortcut's own icon setting is copied
                // unchanged.
                icon = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), (Primitive)"Icon");
                Controls.SetTextBoxText(feedback, oldlog + newline + (Primitive)"Keeping default icon for " + LDFile.GetFile(Primitive.GetArrayValue(shortcuts, i)));
            }
            // The output name is LDFile.GetFile of the source path plus ".lnk". Entries with the
            // same name from different passes overwrite each other, and the later pass wins.
            LDShell.ShellLink(output_folder + LDFile.GetFile(Primitive.GetArrayValue(shortcuts, i)) + (Primitive)".lnk", target);
            // The link is first created with only its target, then every copied property is
            // written onto it. The order of the arguments must match what ShellLinkSet expects.
            LDShell.ShellLinkSet(output_folder + LDFile.GetFile(Primitive.GetArrayValue(shortcuts, i)) + (Primitive)".lnk", target, args, folder, desc, icon, hotkey, style);
            // Counts every entry that is processed, whether or not a custom icon was found.
            counter += (Primitive)1d;
            i += (Primitive)1d;
        }
        i = (Primitive)1d;
        while (true)
        {
            if (!Primitive.ConvertToBoolean((i <= Array.GetItemCount(shortcuts2)))) {
                break;
            }
            oldlog = Controls.GetTextBoxText(feedback);
            target = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts2, i), (Primitive)"Target");
            args = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts2, i), (Primitive)"Args");
            folder = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts2, i), (Primitive)"Folder");
            desc = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts2, i), (Primitive)"Desc");
            hotkey = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts2, i), (Primitive)"HotKey");
            style = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts2, i), (Primitive)"Style");
            if (Primitive.ConvertToBoolean(LDFile.Exists(icons + LDFile.GetFile(target) + (Primitive)".ico"))) {
                icon = icons + LDFile.GetFile(target) + (Primitive)".ico";
                Controls.SetTextBoxText(feedback, oldlog + newline + (Primitive)"Applied icon for " + LDFile.GetFile(Primitive.GetArrayValue(shortcuts2, i)));
            }
            else {
                icon = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts2, i), (Primitive)"Icon");
                Controls.SetTextBoxText(feedback, oldlog + newline + (Primitive)"Keeping default icon for " + LDFile.GetFile(Primitive.GetArrayValue(shortcuts2, i)));
            }
            LDShell.ShellLink(output_folder + LDFile.GetFile(Primitive.GetArrayValue(shortcuts2, i)) + (Primitive)".lnk", target);
            LDShell.ShellLinkSet(output_folder + LDFile.GetFile(Primitive.GetArrayValue(shortcuts2, i)) + (Primitive)".lnk", target, args, folder, desc, icon, hotkey, style);
            counter += (Primitive)1d;
            i += (Primitive)1d;
        }
        i = (Primitive)1d;
        while (true)
        {
            if (!Primitive.ConvertToBoolean((i <= Array.GetItemCount(folders1)))) {
                break;
            }
            oldlog = Controls.GetTextBoxText(feedback);
            target = LDShell.ShellLinkGet(Primitive.GetArrayValue(folders1, i), (Primitive)"Target");
            args = LDShell.ShellLinkGet(Primitive.GetArrayValue(folders1, i), (Primitive)"Args");
            folder = LDShell.ShellLinkGet(Primitive.GetArrayValue(folders1, i), (Primitive)"Folder");
            desc = LDShell.ShellLinkGet(Primitive.GetArrayValue(folders1, i), (Primitive)"Desc");
            hotkey = LDShell.ShellLinkGet(Primitive.GetArrayValue(folders1, i), (Primitive)"HotKey");
            style = LDShell.ShellLinkGet(Primitive.GetArrayValue(folders1, i), (Primitive)"Style");
            if (Primitive.ConvertToBoolean(LDFile.Exists(icons + LDFile.GetFile(target) + (Primitive)".ico"))) {
                icon = icons + LDFile.GetFile(target) + (Primitive)".ico";
                Controls.SetTextBoxText(feedback, oldlog + newline + (Primitive)"Applied icon for " + LDFile.GetFile(Primitive.GetArrayValue(folders1, i)));
            }
            else {
                icon = LDShell.ShellLinkGet(Primitive.GetArrayValue(folders1, i), (Primitive)"Icon");
                Controls.SetTextBoxText(feedback, oldlog + newline + (Primitive)"Keeping default icon for " + LDFile.GetFile(Primitive.GetArrayValue(folders1, i)));
            }
            LDShell.ShellLink(output_folder + LDFile.GetFile(Primitive.GetArrayValue(folders1, i)) + (Primitive)".lnk", target);
            LDShell.ShellLinkSet(output_folder + LDFile.GetFile(Primitive.GetArrayValue(folders1, i)) + (Primitive)".lnk", target, args, folder, desc, icon, hotkey, style);
            counter += (Primitive)1d;
            i += (Primitive)1d;
        }
        oldlog = Controls.GetTextBoxText(feedback);
        // The total covers all three passes, including any earlier clicks.
        Controls.SetTextBoxText(feedback, oldlog + newline + (Primitive)"Finished (" + counter + (Primitive)") objects");
    }
}
