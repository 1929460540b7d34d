// Stand-in for the DevExpress WinForms controls (DevExpress.Utils, LookAndFeel, Skins, UserSkins):
// appearance settings and the start-up styling calls, over plain Windows Forms.
using System;
using System.Drawing;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { True, False }

    public class AppearanceOptions
    {
        private bool useFont, useBackColor;
        internal event EventHandler Changed;
        public bool UseFont { get { return useFont; } set { useFont = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public bool UseBackColor { get { return useBackColor; } set { useBackColor = value; Changed?.Invoke(this, EventArgs.Empty); } }
    }

    public class AppearanceObject
    {
        private Font font;
        private Color backColor = Color.Empty;
        internal event EventHandler Changed;

        public AppearanceObject()
        {
            Options = new AppearanceOptions();
            Options.Changed += (s, e) => Changed?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Font the program asks for at start-up; kept for the controls that take no font of their own.</summary>
        public static Font DefaultFont { get; set; }

        public AppearanceOptions Options { get; private set; }
        public Font Font { get { return font; } set { font = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public Color BackColor { get { return backColor; } set { backColor = value; Changed?.Invoke(this, EventArgs.Empty); } }
    }
}

namespace DevExpress.LookAndFeel
{
    public class UserLookAndFeel
    {
        private static readonly UserLookAndFeel defaultLookAndFeel = new UserLookAndFeel();
        public static UserLookAndFeel Default { get { return defaultLookAndFeel; } }

        /// <summary>Skins are not drawn here: Windows Forms' own look is kept.</summary>
        public void SetSkinStyle(string skinName) { }
    }
}

namespace DevExpress.Skins
{
    public static class SkinManager
    {
        public static void EnableFormSkins() { }
    }
}

namespace DevExpress.UserSkins
{
    public static class BonusSkins
    {
        public static void Register() { }
    }
}
