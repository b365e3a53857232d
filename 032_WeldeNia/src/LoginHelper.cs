/*
 * Keeps the logged-in user, the user's right bits and default language as static state, read from
 * BC_USERS, which is refilled on each login, SetUser or Logout. A password passes when the stored
 * PASSWORD equals the key built by GetPasswordKey. TypeRights maps tree node types to the right
 * numbers needed to edit them, filled by the static constructor, and setting CurrentUser raises
 * CurrentUserChanged.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using WeldeNia.Dataset;
using WeldeNia.Dataset.UserDataSetTableAdapters;

namespace WeldeNia
{
	public static class LoginHelper
	{
		public static event EventHandler CurrentUserChanged;
		public static UserDataSet DataSet = new UserDataSet();
		/// <summary>
		/// Bit n-1 holds right n, so FLAGS 10 (binary 1010) grants rights 2 and 4.
		/// </summary>
		public static int CurrentRights;
		public static int DefaultLanguageID = 0;
		/// <summary>
		/// A type may have several entries, and holding any one of them is enough.
		/// </summary>
		public static List<TypeRightRel> TypeRights = new List<TypeRightRel>();

		/// <summary>Right numbers (bits of BC_USERS.FLAGS) of the editor's user levels.</summary>
		public static class EditorUserLevel
		{
			public const int BasicConfigEdit = 1, RecipeEdit = 2, ConfigRead = 3, PlantConfigEdit = 4, PlantConfigRead = 5;
		}

		
		[DllImport("Guti20.dll")]
		private static extern void MD5Str(string s, StringBuilder ret);
		
		[DllImport("Guti20.dll")]
		private static extern uint StrHash(string s);

		private static string _CurrentUser;
		static LoginHelper()
		{
			InitRights();
		}

		public static void AddTypeRight(Type ObjectType, int RightNumber)
		{
			TypeRights.Add(new TypeRightRel(ObjectType, RightNumber));
		}

		public static string CurrentUser {
		   get {
			  return _CurrentUser;
		   }
		   // Raised on every assignment, even with an unchanged name.
		   set {
			  _CurrentUser = value;

				if (CurrentUserChanged != null)
				{
					CurrentUserChanged(typeof(LoginHelper), EventArgs.Empty);
				}
		   }
		}


		/// <summary>
		/// Throws unless exactly one row has the name and its PASSWORD equals the key for that
		/// row's ID. Rights and the user are set only after the check, and DefaultLanguageID keeps
		/// its old value when the column is DBNull.
		/// </summary>
		public static void CheckUser(string username, string password)
		{
			BC_USERSTableAdapter userTA = new BC_USERSTableAdapter { ClearBeforeFill = true };
			userTA.Fill(DataSet.BC_USERS);
			// Doubling single quotes keeps the name inside the quoted filter literal, and a null
			// name is treated as empty.
			DataRow[] usr = DataSet.BC_USERS.Select(string.Format("USER_NAME = '{0}'", (username ?? "").Replace("'", "''")));
			if (usr.Length != 1 || (string)usr[0]["PASSWORD"] != GetPasswordKey((int)usr[0]["ID"], password))
			{
				throw new Exception("Login failed.");
			}
			CurrentRights = (int)usr[0]["FLAGS"];
			CurrentUser = username;
			if (usr[0]["DEFAULT_LANG_ID"] != DBNull.Value) DefaultLanguageID = (int)usr[0]["DEFAULT_LANG_ID"];
		}

		/// <summary>
		/// Needs no password, but the name must exist, because an empty result makes usr[0] throw.
		/// </summary>
		public static void SetUser(string username)
		{
		    BC_USERSTableAdapter userTA = new BC_USERSTableAdapter { ClearBeforeFill = true };
		    userTA.Fill(DataSet.BC_USERS);
		    DataRow[] usr = DataSet.BC_USERS.Select(string.Format("USER_NAME = '{0}'", (username ?? "").Replace("'", "''")));
			CurrentRights = (int)usr[0]["FLAGS"];
            CurrentUser = username;
		    if (usr[0]["DEFAULT_LANG_ID"] != DBNull.Value) DefaultLanguageID = (int)usr[0]["DEFAULT_LANG_ID"];
		}


		/// <summary>
		/// Joins the MD5Str result for the password plus a fixed salt with StrHash of that result
		/// followed by the user ID as eight upper-case hex digits. The StrHash value is also
		/// written as eight upper-case hex digits, so ID 26 adds "0000001A" and the same password
		/// gives different keys for different users.
		/// </summary>
		public static string GetPasswordKey(int userid, string password)
		{
			string str;
			const string loginsalt = "jfghöl a.kfegjb ndfkbvaq öra.dvba iwe9824df- ak.sjbg";
			
			var md5Key = new StringBuilder(32);
			MD5Str(password+loginsalt, md5Key);
			
			str = md5Key.ToString();
			return (str + StrHash(str + userid.ToString("x8").ToUpper()).ToString("x8").ToUpper());
		}


		public static bool HasRight(int rightnumber)
		{
			// Right 0 is always granted, and the number is masked to five bits, so right 4 tests
			// mask 8 and right 33 tests the same bit as right 1.
			if (rightnumber == 0) return true;
			return ((1 << ((rightnumber-1) & 31)) & CurrentRights) > 0;
		}

		public static bool HasTypeRight(Type ObjectType)
		{
			foreach (TypeRightRel r in TypeRights)
			{
				if (r.ObjectType != ObjectType) continue;
				if (HasRight(r.RightNumber)) return true;
			}
			return false;
		}

		/// <summary>
		/// Shows the dialog again after each failed check, returning false only on Cancel.
		/// </summary>
		public static bool Login()
		{

			LoginForm frmLogin = new LoginForm();

			while (frmLogin.DialogResult != DialogResult.OK) {
				frmLogin.ShowDialog();

				if (frmLogin.DialogResult == DialogResult.Cancel) {
					return false;
				} else {
					try {
						CheckUser(frmLogin.tbUserName.Text, frmLogin.tbPassword.Text);
						return true;
					} catch (Exception ex) {
						MessageBox.Show(ex.Message);
						frmLogin.DialogResult = DialogResult.Retry;
					}
				}
			}

			return false;
		}


		// Aktuellen Benutzer abmelden
		public static void Logout()
		{
			// Uses the 'Nobody' row when exactly one exists; otherwise rights become 0 and the
			// user name empty, and CurrentUserChanged is raised in both cases.
			BC_USERSTableAdapter userTA = new BC_USERSTableAdapter { ClearBeforeFill = true };
			userTA.Fill(DataSet.BC_USERS);
			DataRow[] usr = DataSet.BC_USERS.Select("USER_NAME = 'Nobody'");
			if ( usr.Length != 1) {
				CurrentRights = 0;
				CurrentUser = "";
			} else {
				CurrentRights = (int)usr[0]["FLAGS"];
                CurrentUser = "Nobody";
				if (usr[0]["DEFAULT_LANG_ID"] != DBNull.Value)
					DefaultLanguageID = (int)usr[0]["DEFAULT_LANG_ID"];
			}

		}

		/// <summary>
		/// The numbers match EditorUserLevel: hardware and plant types need 4, area, class,
		/// property and phase types need 1, and recipe types need 2. Each further call appends the
		/// same entries again.
		/// </summary>
		public static void InitRights() {
			AddTypeRight(typeof(EnumsTreeNode), 4);
			AddTypeRight(typeof(EnumTreeNode), 4);
			AddTypeRight(typeof(EngUnitsTreeNode), 4);
			AddTypeRight(typeof(ProjectInfoTreeNode), 4);
			AddTypeRight(typeof(BxStationTreeNode), 4);
			AddTypeRight(typeof(HardwareTreeNode), 4);
			AddTypeRight(typeof(PlcTreeNode), 4);
			AddTypeRight(typeof(UnitsTreeNode), 4);
			AddTypeRight(typeof(UnitTreeNode), 4);
			AddTypeRight(typeof(HwAInTreeNode), 4);
			AddTypeRight(typeof(HwDInTreeNode), 4);
			AddTypeRight(typeof(HwSwitchTreeNode), 4);
			AddTypeRight(typeof(HwCounterTreeNode), 4);
			AddTypeRight(typeof(HwValuesTreeNode), 4);
			AddTypeRight(typeof(HwPIDTreeNode), 4);
			AddTypeRight(typeof(HwActTreeNode), 4);
			AddTypeRight(typeof(HwMsgTreeNode), 4);
			AddTypeRight(typeof(HwFrequenceConverterTreeNode), 4);
			AddTypeRight(typeof(HwModuleXTreeNode), 4);
			AddTypeRight(typeof(HwMMTreeNode), 4);
			AddTypeRight(typeof(HwPolygonTableTreeNode), 4);
			AddTypeRight(typeof(HwControlModuleTreeNode), 4);
			AddTypeRight(typeof(AreasTreeNode), 1);
			AddTypeRight(typeof(AreaTreeNode), 1);
			AddTypeRight(typeof(RecipeTextsTreeNode), 2);
			AddTypeRight(typeof(RecipeTextTreeNode), 2);
			AddTypeRight(typeof(ClassTreeNode), 1);
			AddTypeRight(typeof(PropertiesTreeNode), 1);
			AddTypeRight(typeof(PropertyTreeNode), 1);
			AddTypeRight(typeof(PhasesTreeNode), 1);
			AddTypeRight(typeof(PhaseTreeNode), 1);
			AddTypeRight(typeof(ParamTreeNode), 1);
			AddTypeRight(typeof(RecipesTreeNode), 2);
			AddTypeRight(typeof(RecipeTreeNode), 2);
			AddTypeRight(typeof(StepPhaseTreeNode), 2);
			AddTypeRight(typeof(UnitRecipeTreeNode), 2);
		}

	}


}
