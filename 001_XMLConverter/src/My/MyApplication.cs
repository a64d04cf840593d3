/*
 * Factory methods that fill the info structs from environment values and the lengths of ModMain
 * string constants; the constructor calls newHandleWin to set handleWin.
 */
using System;
using System.Drawing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace XMLConverter.My {
    partial class MyApplication {
        private FormMainInfo newFormMain(string String1)
        {
            FormMainInfo result = default;
            // The object initializer runs after the constructor, so Text ends up as the Recent
            // folder path and String1 has no effect on the result.
            result = new FormMainInfo(String1) {
                Text = Environment.GetFolderPath(Environment.SpecialFolder.Recent),
                BackColor = Color.Lavender,
                ForeColor = Color.DarkBlue,
                Enabled = true,
                Width = Strings.Len(ModuleAndClass.ModMain.PubLink),
                Height = Strings.Len(ModuleAndClass.ModMain.AppShellPath),
                Visible = true
            };
            return result;
        }
        private HandleWinInfo newHandleWin(string String1)
        {
            HandleWinInfo result = default;
            // Text is (days in the current month + length of PubDesc) * length of PubText; for
            // example, 30 days with lengths 10 and 4 gives (30 + 10) * 4 = 160. String1 is not
            // used.
            result = new HandleWinInfo {
                Text = (System.DateTime.DaysInMonth(DateAndTime.Year(DateAndTime.Now), DateAndTime.Month(DateAndTime.Now)) + Strings.Len(ModuleAndClass.ModMain.PubDesc)) * Strings.Len(ModuleAndClass.ModMain.PubText),
                BackColor = Console.BackgroundColor,
                ForeColor = Console.ForegroundColor,
                Enabled = true,
                Width = Strings.Len(ModuleAndClass.ModMain.ProdLegal),
                Height = Strings.Len(ModuleAndClass.ModMain.SectInfo),
                Visible = true
            };
            return result;
        }
    }
}
