/*
 * Builds a folder of copied Start menu shortcuts that point to the same targets as the originals
 * but use custom icons where one is available. _Main gathers shortcut paths from the machine-wide
 * Start menu, from the Start menu under LDFile.AppDataFolder, and from each directory below the
 * latter. It then shows a window with an Apply button and a log box. Clicking the button runs
 * applyicons, which reads each gathered shortcut and writes a rebuilt copy into output_folder.
 * Both methods share state only through the static fields, so _Main must fill the three path lists
 * before the button can do any work.
 */
using Microsoft.SmallBasic.Library;
using Microsoft.SmallBasic.Library.Internal;
using LitDev;


internal sealed class _SmallBasicProgram
{
    /// <summary>
    /// A line-feed character (code 10), used to separate entries appended to the log box.
    /// </summary>
    static Primitive newline;
    static Primitive shortcuts;
    static Primitive user_shortcuts;
    static Primitive folders;
    static Primitive i;
    /// <summary>
    /// Keyed by the same index as folders, so entry i belongs to the i-th directory.
    /// </summary>
    static Primitive subfolder_shortcuts;
    static Primitive output_folder;
    static Primitive icons;
    static Primitive applybutton;
    static Primitive oldlog;
    static Primitive feedback;
    /// <summary>
    /// Total of shortcuts written. It is set to zero only in _Main, so a second click adds onto the
    /// first run's total.
    /// </summary>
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
        newline = Text.GetCharacter(10);
        // The machine-wide Start menu. Only files directly in this folder are listed here;
        // subfolders are handled through subfolder_shortcuts.
        shortcuts = File.GetFiles("C:\\ProgramData\\Microsoft\\Windows\\Start Menu\\Programs");
        // Top-level files of the per-user Start menu.
        user_shortcuts = File.GetFiles(LDFile.AppDataFolder + "\\Microsoft\\Windows\\Start Menu\\Programs");
        folders = File.GetDirectories(LDFile.AppDataFolder + "\\Microsoft\\Windows\\Start Menu\\Programs");
        // Replaces the value from the previous line with every directory found under the per-user
        // Start menu.
        folders = LDFile.GetAllDirectories(LDFile.AppDataFolder + "\\Microsoft\\Windows\\Start Menu\\Programs");
        i = 1;
        while (true)
        {
            // Small Basic arrays here are indexed from 1, so i runs from 1 up to the item count
            // inclusive.
            if (!Primitive.ConvertToBoolean(i <= Array.GetItemCount(folders))) {
                break;
            }
            // Only item 1 of each directory's file list is stored, so each directory contributes
            // at most one shortcut.
            subfolder_shortcuts = Primitive.SetArrayValue(Primitive.GetArrayValue(File.GetFiles(Primitive.GetArrayValue(folders, i)), 1), subfolder_shortcuts, i);
            // Writing the path also makes the text window visible, which the PauseIfVisible call
            // later in _Main depends on.
            TextWindow.WriteLine(Primitive.GetArrayValue(folders, i));
            i += 1;
        }
        // Each output path is formed by plain concatenation, so both folder paths must end with a
        // backslash.
        output_folder = "D:\\materialos\\new_shortcuts\\";
        icons = "D:\\materialos\\icons\\";
        GraphicsWindow.BrushColor = "Black";
        GraphicsWindow.FontBold = "False";
        GraphicsWindow.CanResize = "False";
        GraphicsWindow.Title = "Apply MaterialOS";
        applybutton = Controls.AddButton("Apply!", 0, 0);
        Controls.SetSize(applybutton, GraphicsWindow.Width, 25);
        // The handler is not tied to a particular button; applybutton is the only button created,
        // so any click runs applyicons.
        Controls.ButtonClicked += applyicons;
        // The log box fills the rest of the window below the 25-pixel button.
        feedback = Controls.AddMultiLineTextBox(0, 25);
        Controls.SetSize(feedback, GraphicsWindow.Width, GraphicsWindow.Height - 25);
        counter = 0;
        Controls.SetTextBoxText(feedback, "Click 'apply' to start!");
        // Waits in the text window only if the folder listing above showed it.
        TextWindow.PauseIfVisible();
        SmallBasicApplication.EndProgram();
    }
    /// <summary>
    /// Runs three identical passes, over the machine-wide shortcuts, the per-user shortcuts and
    /// subfolder_shortcuts, and writes one output shortcut per entry.
    /// </summary>
    internal static void applyicons()
    {
        
        i = 1;
        while (true)
        {
            if (!Primitive.ConvertToBoolean(i <= Array.GetItemCount(shortcuts))) {
                break;
            }
            // The log is read again for every entry, and the message is appended to it, so the box
            // keeps every line written so far.
            oldlog = Controls.GetTextBoxText(feedback);
            // These six properties, plus the icon chosen below, are copied onto the new shortcut.
            target = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), "Target");
            args = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), "Args");
            folder = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), "Folder");
            desc = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), "Desc");
            hotkey = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), "HotKey");
            style = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), "Style");
            // The icon is matched by the target's file name, not the shortcut's name, so shortcuts
            // to the same program get the same custom icon.
            if (Primitive.ConvertToBoolean(LDFile.Exists(icons + LDFile.GetFile(target) + ".ico"))) {
                icon = icons + LDFile.GetFile(target) + ".ico";
                Controls.SetTextBoxText(feedback, oldlog + newline + "Applied icon for " + LDFile.GetFile(Primitive.GetArrayValue(shortcuts, i)));
            }
            else {
                // Without a matching custom icon, the icon recorded in the original shortcut is
                // carried over.
                icon = LDShell.ShellLinkGet(Primitive.GetArrayValue(shortcuts, i), "Icon");
                Controls.SetTextBoxText(feedback, oldlog + newline + "Keeping default icon for " + LDFile.GetFile(Primitive.GetArrayValue(shortcuts, i)));
            }
            // The output name comes from the source shortcut's name, so shortcuts with the same
            // name from different lists write to the same output path.
            LDShell.ShellLink(output_folder + LDFile.GetFile(Primitive.GetArrayValue(shortcuts, i)) + ".lnk", target);
            // ShellLink first creates the link at that path, and this call then sets all of its
            // properties.
            LDShell.ShellLinkSet(output_folder + LDFile.GetFile(Primitive.GetArrayValue(shortcuts, i)) + ".lnk", target, args, folder, desc, icon, hotkey, style);
            counter += 1;
            i += 1;
        }
        // Same steps as the previous loop, applied to the per-user shortcuts.
        i = 1;
        while (true)
        {
            if (!Primitive.ConvertToBoolean(i <= Array.GetItemCount(user_shortcuts))) {
                break;
            }
            oldlog = Controls.GetTextBoxText(feedback);
            target = LDShell.ShellLinkGet(Primitive.GetArrayValue(user_shortcuts, i), "Target");
            args = LDShell.ShellLinkGet(Primitive.GetArrayValue(user_shortcuts, i), "Args");
            folder = LDShell.ShellLinkGet(Primitive.GetArrayValue(user_shortcuts, i), "Folder");
            desc = LDShell.ShellLinkGet(Primitive.GetArrayValue(user_shortcuts, i), "Desc");
            hotkey = LDShell.ShellLinkGet(Primitive.GetArrayValue(user_shortcuts, i), "HotKey");
            style = LDShell.ShellLinkGet(Primitive.GetArrayValue(user_shortcuts, i), "Style");
            if (Primitive.ConvertToBoolean(LDFile.Exists(icons + LDFile.GetFile(target) + ".ico"))) {
                icon = icons + LDFile.GetFile(target) + ".ico";
                Controls.SetTextBoxText(feedback, oldlog + newline + "Applied icon for " + LDFile.GetFile(Primitive.GetArrayValue(user_shortcuts, i)));
            }
            else {
                icon = LDShell.ShellLinkGet(Primitive.GetArrayValue(user_shortcuts, i), "Icon");
                Controls.SetTextBoxText(feedback, oldlog + newline + "Keeping default icon for " + LDFile.GetFile(Primitive.GetArrayValue(user_shortcuts, i)));
            }
            LDShell.ShellLink(output_folder + LDFile.GetFile(Primitive.GetArrayValue(user_shortcuts, i)) + ".lnk", target);
            LDShell.ShellLinkSet(output_folder + LDFile.GetFile(Primitive.GetArrayValue(user_shortcuts, i)) + ".lnk", target, args, folder, desc, icon, hotkey, style);
            counter += 1;
            i += 1;
        }
        // Same steps again, for the one file taken from each subdirectory.
        i = 1;
        while (true)
        {
            if (!Primitive.ConvertToBoolean(i <= Array.GetItemCount(subfolder_shortcuts))) {
                break;
            }
            oldlog = Controls.GetTextBoxText(feedback);
            target = LDShell.ShellLinkGet(Primitive.GetArrayValue(subfolder_shortcuts, i), "Target");
            args = LDShell.ShellLinkGet(Primitive.GetArrayValue(subfolder_shortcuts, i), "Args");
            folder = LDShell.ShellLinkGet(Primitive.GetArrayValue(subfolder_shortcuts, i), "Folder");
            desc = LDShell.ShellLinkGet(Primitive.GetArrayValue(subfolder_shortcuts, i), "Desc");
            hotkey = LDShell.ShellLinkGet(Primitive.GetArrayValue(subfolder_shortcuts, i), "HotKey");
            style = LDShell.ShellLinkGet(Primitive.GetArrayValue(subfolder_shortcuts, i), "Style");
            if (Primitive.ConvertToBoolean(LDFile.Exists(icons + LDFile.GetFile(target) + ".ico"))) {
                icon = icons + LDFile.GetFile(target) + ".ico";
                Controls.SetTextBoxText(feedback, oldlog + newline + "Applied icon for " + LDFile.GetFile(Primitive.GetArrayValue(subfolder_shortcuts, i)));
            }
            else {
                icon = LDShell.ShellLinkGet(Primitive.GetArrayValue(subfolder_shortcuts, i), "Icon");
                Controls.SetTextBoxText(feedback, oldlog + newline + "Keeping default icon for " + LDFile.GetFile(Primitive.GetArrayValue(subfolder_shortcuts, i)));
            }
            LDShell.ShellLink(output_folder + LDFile.GetFile(Primitive.GetArrayValue(subfolder_shortcuts, i)) + ".lnk", target);
            LDShell.ShellLinkSet(output_folder + LDFile.GetFile(Primitive.GetArrayValue(subfolder_shortcuts, i)) + ".lnk", target, args, folder, desc, icon, hotkey, style);
            counter += 1;
            i += 1;
        }
        oldlog = Controls.GetTextBoxText(feedback);
        // The reported count includes entries from all three passes, whether they got a custom
        // icon or kept the default.
        Controls.SetTextBoxText(feedback, oldlog + newline + "Finished (" + counter + ") objects");
    }
}
