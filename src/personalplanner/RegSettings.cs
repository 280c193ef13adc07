using System;
using System.Text;
using System.Windows.Forms;
using Microsoft.Win32;
using System.Collections.Specialized;
using System.Globalization;
using System.Security.Permissions;

namespace personalplanner
{
	/// <summary>
	/// Static holder for per-user settings under HKEY_CURRENT_USER. Nothing is cached, so every
	/// getter and setter opens the registry again.
	/// </summary>
	public sealed class RegSettings
	{
        private static string REG_TRIAL_CATEGORY = "IDENTITIES";
        private static string REGKEY_TRIAL = "UserIDGA";
        private static string REGKEY_TRIAL_SEC = "UserIDGASEC";

        private static string REG_CATEGORY = "SOFTWARE";
        private static string REGKEY_COMPANY_NAME = "Ixteren";
		private static string REGKEY_APPLICATION_NAME = "Goal Aware";
		private static string REGKEY_APPLICATION_DIRECTORY = "AppDir";
		public static string regPath = REG_CATEGORY + @"\" + REGKEY_COMPANY_NAME + @"\" + REGKEY_APPLICATION_NAME;

		private static string REGKEY_SKINS_DIRECTORY = "SkinsDir";
		private static string IMPLICIT_SKINS_DIRECTORY = "Skins";

		private static string REGKEY_PREFERRED_SKIN = "Skin";

		private static string REGKEY_PREFERRED_CULTURE = "Culture";
		private static string IMPLICIT_PREFERRED_CULTURE = "en";

		private static string REGKEY_SHOW_SPLASH_SCREEN = "ShowSplashScreen";
		private static bool IMPLICIT_SHOW_SPLASH_SCREEN = true;

		private static string REGPATH_RUN_TRAY_ON_STARTUP = @"Software\Microsoft\Windows\CurrentVersion\Run";
		private static string REGKEY_RUN_TRAY_ON_STARTUP = "CSTrayStartup";
		private static string EXENAME_RUN_TRAY_ON_STARTUP = "cstray.exe";

		public static string REGKEY_WIZARD_AND_NOT_CLASSIC = "WizardMode";
		private static bool IMPLICIT_WIZARD_AND_NOT_CLASSIC = true;

		public static string REGKEY_OPEN_AT_STARTUP = "OpenAtStart";
		private static bool IMPLICIT_OPEN_AT_STARTUP = false;

		public static string REGKEY_ALWAYS_ON_TOP = "AlwaysOnTop";
		private static bool IMPLICIT_ALWAYS_ON_TOP = false;

		public static string REGKEY_FULL_ROW_SELECT = "FullRowSelect";
		private static bool IMPLICIT_FULL_ROW_SELECT = true;

		public static string REGKEY_VIEW_ON_DOUBLE_CLICK = "ViewOnActivate";
		private static bool IMPLICIT_VIEW_ON_DOUBLE_CLICK = false;

		public static string REGKEY_CONFIRM_ON_CLOSE_ARCHIVE = "ConfirmClose";
		private static bool IMPLICIT_CONFIRM_ON_CLOSE_ARCHIVE = true;

		public static string REGKEY_CONFIRM_ON_EXIT = "ConfirmExit";
		private static bool IMPLICIT_CONFIRM_ON_EXIT = true;

		public static string REGKEY_CONFIRM_ON_DELETE_FILES = "ConfirmDelete";
		private static bool IMPLICIT_CONFIRM_ON_DELETE_FILES = true;

		public static string REGKEY_SHOW_DIALOG_AT_SUCCESS = "ShowSuccess";
		private static bool IMPLICIT_SHOW_DIALOG_AT_SUCCESS = true;

		public static string REGKEY_SHOW_DIALOG_AT_FAILURE = "ShowFailure";
		private static bool IMPLICIT_SHOW_DIALOG_AT_FAILURE = true;

		public static string REGKEY_SHOW_DIALOG_AT_CANCEL = "ShowCancel";
		private static bool IMPLICIT_SHOW_DIALOG_AT_CANCEL = false;

		public static string REGKEY_COMPRESSION = "Compression";
		private static string IMPLICIT_COMPRESSION  = "Normal";

			
		public static StringDictionary Associations;

		/// <summary>
		/// StringDictionary keys are case-insensitive, and Add throws on a duplicate, so each
		/// REGKEY_* name must be distinct ignoring case.
		/// </summary>
		static RegSettings()
		
		{
			Associations = new StringDictionary();
			Associations.Add(REGKEY_WIZARD_AND_NOT_CLASSIC, IMPLICIT_WIZARD_AND_NOT_CLASSIC.ToString());
			Associations.Add(REGKEY_OPEN_AT_STARTUP, IMPLICIT_OPEN_AT_STARTUP.ToString());
			Associations.Add(REGKEY_ALWAYS_ON_TOP, IMPLICIT_ALWAYS_ON_TOP.ToString());
			Associations.Add(REGKEY_FULL_ROW_SELECT, IMPLICIT_FULL_ROW_SELECT.ToString());
			Associations.Add(REGKEY_VIEW_ON_DOUBLE_CLICK, IMPLICIT_VIEW_ON_DOUBLE_CLICK.ToString());
			Associations.Add(REGKEY_CONFIRM_ON_CLOSE_ARCHIVE, IMPLICIT_CONFIRM_ON_CLOSE_ARCHIVE.ToString());
			Associations.Add(REGKEY_CONFIRM_ON_EXIT, IMPLICIT_CONFIRM_ON_EXIT.ToString());
			Associations.Add(REGKEY_CONFIRM_ON_DELETE_FILES, IMPLICIT_CONFIRM_ON_DELETE_FILES.ToString());
			Associations.Add(REGKEY_SHOW_DIALOG_AT_SUCCESS, IMPLICIT_SHOW_DIALOG_AT_SUCCESS.ToString());
			Associations.Add(REGKEY_SHOW_DIALOG_AT_FAILURE, IMPLICIT_SHOW_DIALOG_AT_FAILURE.ToString());
			Associations.Add(REGKEY_SHOW_DIALOG_AT_CANCEL, IMPLICIT_SHOW_DIALOG_AT_CANCEL.ToString());
			// Defaults are kept as strings ("True"/"False") so the bool and string accessors can
			// share one table.
			Associations.Add(REGKEY_COMPRESSION, IMPLICIT_COMPRESSION);

			
		}


		public static string GetRegistryPath()
		{
			return regPath;
		}

		public static string GetAppPathKey()
		{
			return REGKEY_APPLICATION_DIRECTORY;
		}

		/// <summary>
		/// Writes every default unconditionally, replacing any values the user already saved.
		/// </summary>
		public static void CreateRegEntries()
		{
			
			RegistryPermission permission = new RegistryPermission(RegistryPermissionAccess.Write, @"HKEY_CURRENT_USER\" + regPath);
			permission.Demand();

			RegistryKey key = Registry.CurrentUser.CreateSubKey(regPath);
			key.SetValue(REGKEY_APPLICATION_DIRECTORY, Application.StartupPath);
			key.SetValue(REGKEY_SKINS_DIRECTORY, IMPLICIT_SKINS_DIRECTORY);

			// This overwrites both trial dates with today, so calling it again restarts them.
			SetTrialKey();
			SetSecondTrialKey(DateTime.Now);
			


			// Bools are stored as their text "True"/"False", matching what SetRegistryBoolValue
			// writes.
			key.SetValue(REGKEY_SHOW_SPLASH_SCREEN, IMPLICIT_SHOW_SPLASH_SCREEN);
			key.SetValue(REGKEY_WIZARD_AND_NOT_CLASSIC, IMPLICIT_WIZARD_AND_NOT_CLASSIC);
			key.SetValue(REGKEY_ALWAYS_ON_TOP, IMPLICIT_ALWAYS_ON_TOP);
			key.SetValue(REGKEY_CONFIRM_ON_CLOSE_ARCHIVE, IMPLICIT_CONFIRM_ON_CLOSE_ARCHIVE);
			key.SetValue(REGKEY_CONFIRM_ON_DELETE_FILES, IMPLICIT_CONFIRM_ON_DELETE_FILES);
			key.SetValue(REGKEY_CONFIRM_ON_EXIT, IMPLICIT_CONFIRM_ON_EXIT);
			key.SetValue(REGKEY_FULL_ROW_SELECT, IMPLICIT_FULL_ROW_SELECT);
			key.SetValue(REGKEY_OPEN_AT_STARTUP, IMPLICIT_OPEN_AT_STARTUP);
			key.SetValue(REGKEY_VIEW_ON_DOUBLE_CLICK, IMPLICIT_VIEW_ON_DOUBLE_CLICK);
			key.SetValue(REGKEY_COMPRESSION, IMPLICIT_COMPRESSION);

			key.Close();
		}

        public static void SetTrialKey()
        {
            RegistryPermission permission = new RegistryPermission(RegistryPermissionAccess.Write, @"HKEY_CURRENT_USER\" + REG_TRIAL_CATEGORY);
            permission.Demand();

            RegistryKey key = null;
            key = Registry.CurrentUser.CreateSubKey(REG_TRIAL_CATEGORY);
            // Only the date part is stored (midnight). The second trial value keeps the full time.
            key.SetValue(REGKEY_TRIAL, DateTime.Now.Date);
            key.Close();
        }

        public static void SetSecondTrialKey(DateTime time)
        {
            RegistryPermission permission = new RegistryPermission(RegistryPermissionAccess.Write, @"HKEY_CURRENT_USER\" + REG_TRIAL_CATEGORY);
            permission.Demand();

            RegistryKey key = null;
            key = Registry.CurrentUser.CreateSubKey(REG_TRIAL_CATEGORY);
            key.SetValue(REGKEY_TRIAL_SEC, time);
            key.Close();
        }
        public static DateTime GetTrialDate()
        {
            RegistryPermission permission = new RegistryPermission(RegistryPermissionAccess.Write, @"HKEY_CURRENT_USER\" + REG_TRIAL_CATEGORY);
            permission.Demand();

            RegistryKey key = null;
            key = Registry.CurrentUser.OpenSubKey(REG_TRIAL_CATEGORY, true);
            if (key == null)
            {
                // A missing trial key is created with today's date, so the first read on a fresh
                // profile starts the period now.
                SetTrialKey();
                key = Registry.CurrentUser.OpenSubKey(REG_TRIAL_CATEGORY, true);
                // If the key still cannot be opened, DateTime(1, 1, 1) is returned as the
                // fallback.
                if (key == null) return new DateTime(1, 1, 1);
            }

            Object value = null;
            value = key.GetValue(REGKEY_TRIAL);
            if (value == null)
            {
                SetTrialKey();
                value = key.GetValue(REGKEY_TRIAL);
                if (value == null) return new DateTime(1, 1, 1); 
            }

            // RegistryKey.SetValue stores a DateTime as its ToString() text. Parsing it back
            // therefore depends on the current culture matching the one used when it was written.
            return Convert.ToDateTime(value);
        }

        public static DateTime GetSecondTrialDate()
        {
            RegistryPermission permission = new RegistryPermission(RegistryPermissionAccess.Write, @"HKEY_CURRENT_USER\" + REG_TRIAL_CATEGORY);
            permission.Demand();

            RegistryKey key = null;
            key = Registry.CurrentUser.OpenSubKey(REG_TRIAL_CATEGORY, true);
            if (key == null)
            {
                SetSecondTrialKey(DateTime.Now);
                key = Registry.CurrentUser.OpenSubKey(REG_TRIAL_CATEGORY, true);
                // The fallback here is year 3000, not year 1 as in GetTrialDate, so callers must
                // not treat the two fallbacks alike.
                if (key == null) return new DateTime(3000, 1, 1);
            }

            Object value = null;
            value = key.GetValue(REGKEY_TRIAL_SEC);
            if (value == null)
            {
                SetSecondTrialKey(DateTime.Now);
                value = key.GetValue(REGKEY_TRIAL_SEC);
                if (value == null) return new DateTime(3000, 1, 1);
            }

            return Convert.ToDateTime(value);
        }
		public static string GetApplicationDirectory() 
		{	
			// The default is the executable's folder when AppDir has never been written.
			return GetRegistryStringValue(REGKEY_APPLICATION_DIRECTORY, System.IO.Path.GetDirectoryName(Application.ExecutablePath));
		}

		public static string GetSkinsDirectory()
		{
			return GetRegistryStringValue(REGKEY_SKINS_DIRECTORY, IMPLICIT_SKINS_DIRECTORY);		
		}

		public static string GetPreferredSkin()
		{
			return  "";
		}

		public static void SetPreferredSkin(string skinName)
		{
			SetRegistryStringValue(REGKEY_PREFERRED_SKIN, skinName);
		}

		public static CultureInfo GetPreferredCulture()
		{
			string tempCulture = GetRegistryStringValue(REGKEY_PREFERRED_CULTURE, IMPLICIT_PREFERRED_CULTURE);
			CultureInfo cultureInfo = null;
			try
			{
				cultureInfo = new CultureInfo(tempCulture);
			}
			catch(Exception)
			{
				// An unrecognised or empty culture name in the registry falls back to "en" instead
				// of failing startup.
				cultureInfo = new CultureInfo(IMPLICIT_PREFERRED_CULTURE);
			}
			return cultureInfo;
		}
		
		public static void SetPreferredCulture(CultureInfo culture)
		{
			SetRegistryStringValue(REGKEY_PREFERRED_CULTURE, culture.ToString());
		}

		public static bool IsShowSplashScreen()
		{
			return GetRegistryBoolValue(REGKEY_SHOW_SPLASH_SCREEN, IMPLICIT_SHOW_SPLASH_SCREEN);	
		}

		public static void SetShowSplashScreen(bool show)
		{
			SetRegistryBoolValue(REGKEY_SHOW_SPLASH_SCREEN, show);
		}

		public static bool IsTrayLoadOnStartup()
		{
			RegistryPermission permission = new RegistryPermission(RegistryPermissionAccess.Write, @"HKEY_CURRENT_USER\" + REGPATH_RUN_TRAY_ON_STARTUP);
			permission.Demand();

			RegistryKey key = Registry.CurrentUser.OpenSubKey(REGPATH_RUN_TRAY_ON_STARTUP);
			// Only the presence of the value is checked. Whatever path it holds still counts as
			// enabled.
			string exeName = key.GetValue(REGKEY_RUN_TRAY_ON_STARTUP) as string;
			key.Close();
			if(exeName == null) return false;
			return true;			
		}

		public static void SetTrayLoadOnStartup(bool load)
		{
			RegistryPermission permission = new RegistryPermission(RegistryPermissionAccess.Write, @"HKEY_CURRENT_USER\" + REGPATH_RUN_TRAY_ON_STARTUP);
			permission.Demand();

			RegistryKey key = Registry.CurrentUser.OpenSubKey(REGPATH_RUN_TRAY_ON_STARTUP, true);
			if(load)
				key.SetValue(REGKEY_RUN_TRAY_ON_STARTUP, GetExeName());
			else
			{
				// DeleteValue throws when the value is absent, hence the check first.
				if(key.GetValue(REGKEY_RUN_TRAY_ON_STARTUP) != null)
					key.DeleteValue(REGKEY_RUN_TRAY_ON_STARTUP);				
			}
			key.Close();
		}

		/// <summary>
		/// Builds the tray exe path, e.g. "C:\App" or "C:\App\" both give "C:\App\cstray.exe".
		/// </summary>
		private static string GetExeName()
		{
			string startupDir = GetApplicationDirectory();
			StringBuilder result = new StringBuilder(startupDir);
			if(!startupDir.EndsWith(@"\"))
				result.Append(@"\");
			result.Append(EXENAME_RUN_TRAY_ON_STARTUP);
			return result.ToString();
		}

		public static bool IsViewOnActivate()
		{
			return GetRegistryBoolValue(REGKEY_VIEW_ON_DOUBLE_CLICK, IMPLICIT_VIEW_ON_DOUBLE_CLICK);	
		}

		public static void SetViewOnActivate(bool value)
		{
			SetRegistryBoolValue(REGKEY_VIEW_ON_DOUBLE_CLICK, value);
		}

		public static bool IsOpenAtStart()
		{
			return GetRegistryBoolValue(REGKEY_OPEN_AT_STARTUP, IMPLICIT_OPEN_AT_STARTUP);	
		}

		public static void SetOpenAtStart(bool value)
		{
			SetRegistryBoolValue(REGKEY_OPEN_AT_STARTUP, value);
		}

		public static bool IsFullRowSelect()
		{
			return GetRegistryBoolValue(REGKEY_FULL_ROW_SELECT, IMPLICIT_FULL_ROW_SELECT);	
		}

		public static void SetFullRowSelect(bool value)
		{
			SetRegistryBoolValue(REGKEY_FULL_ROW_SELECT, value);
		}

		public static bool IsConfirmExit()
		{
			return GetRegistryBoolValue(REGKEY_CONFIRM_ON_EXIT, IMPLICIT_CONFIRM_ON_EXIT);	
		}

		public static void SetConfirmExit(bool value)
		{
			SetRegistryBoolValue(REGKEY_CONFIRM_ON_EXIT, value);
		}

		public static bool IsConfirmDelete()
		{
			return GetRegistryBoolValue(REGKEY_CONFIRM_ON_DELETE_FILES, IMPLICIT_CONFIRM_ON_DELETE_FILES);	
		}

		public static void SetConfirmDelete(bool value)
		{
			SetRegistryBoolValue(REGKEY_CONFIRM_ON_DELETE_FILES, value);
		}

		public static bool IsConfirmClose()
		{
			return GetRegistryBoolValue(REGKEY_CONFIRM_ON_CLOSE_ARCHIVE, IMPLICIT_CONFIRM_ON_CLOSE_ARCHIVE);	
		}

		public static void SetConfirmClose(bool value)
		{
			SetRegistryBoolValue(REGKEY_CONFIRM_ON_CLOSE_ARCHIVE, value);
		}


		public static bool IsAlwaysOnTop()
		{
			return GetRegistryBoolValue(REGKEY_ALWAYS_ON_TOP, IMPLICIT_ALWAYS_ON_TOP);	
		}

		public static void SetAlwaysOnTop(bool value)
		{
			SetRegistryBoolValue(REGKEY_ALWAYS_ON_TOP, value);
		}

		public static bool IsWizardAndNotClassic()
		{
			return GetRegistryBoolValue(REGKEY_WIZARD_AND_NOT_CLASSIC, IMPLICIT_WIZARD_AND_NOT_CLASSIC);	
		}

		public static void SetWizardAndNotClassic(bool value)
		{
			SetRegistryBoolValue(REGKEY_WIZARD_AND_NOT_CLASSIC, value);
		}

		//-----------------------------------------------------------------------------

		public static bool GetRegistryBoolValue(string registryKey)
		{
			// The key must be in Associations. An unknown key looks up null, which converts to
			// false.
			return GetRegistryBoolValue(registryKey, Convert.ToBoolean(Associations[registryKey]));
		}
		public static void SetRegistryBoolValue(string registryKey, bool value)
		{
			RegSettings.SetRegistryStringValue(registryKey, value.ToString());
		}
		public static void SetRegistryBoolDefault(string registryKey)
		{
			SetRegistryBoolValue(registryKey, Convert.ToBoolean(Associations[registryKey]));	
		}

		public static string GetRegistryStringValue(string registryKey)
		{
			// Associations[registryKey] is null for keys not added in the static constructor, so
			// ToString() throws for them. That includes SkinsDir, Skin, Culture and
			// ShowSplashScreen.
			return GetRegistryStringValue(registryKey, Associations[registryKey].ToString());	
		}
		public static void SetRegistryValue(string registryKey, object value)
		{
			SetRegistryStringValue(registryKey, value.ToString());	
		}
		/// <summary>
		/// Creates the application key when it is absent. A missing value is written back with
		/// the default, so later reads see a stored value.
		/// </summary>
		private static string GetRegistryStringValue(string registryKey, string defaultValue)
		{
			RegistryPermission permission = new RegistryPermission(RegistryPermissionAccess.Write, @"HKEY_CURRENT_USER\" + regPath);
			permission.Demand();

			RegistryKey key = Registry.CurrentUser.OpenSubKey(regPath, true);
			if(key == null) 
			{
				key = Registry.CurrentUser.CreateSubKey(regPath);
				if(key == null) return null;
			}
			string value = null;
			if(key == null)
				value = defaultValue;
			else value = (string)key.GetValue(registryKey);
			if(value == null)
			{
				key.SetValue(registryKey, defaultValue);
				value = defaultValue;
			}
			key.Close();
			return value;	
		}

		private static bool GetRegistryBoolValue(string registryKey, bool defaultValue)
		{
			// Convert.ToBoolean accepts "True" or "False" in any case.
			return Convert.ToBoolean(GetRegistryStringValue(registryKey, defaultValue.ToString()));	
		}

		private static void SetRegistryStringValue(string registryKey, string val)
		{
			RegistryPermission permission = new RegistryPermission(RegistryPermissionAccess.Write, @"HKEY_CURRENT_USER\" + regPath);
			permission.Demand();

			RegistryKey key = Registry.CurrentUser.OpenSubKey(regPath, true);
			if(key == null) 
			{
				key = Registry.CurrentUser.CreateSubKey(regPath);
			}
			key.SetValue(registryKey, val);
			key.Close();
		}
	}
}
