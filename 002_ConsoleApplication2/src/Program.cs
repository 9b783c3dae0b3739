using System;
using System.IO;
using System.Xml;

namespace ConsoleApplication2
{
    class Program
    {
        static void Main(string[] args)
        {
            string filePath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) +
                              "\\Travelport\\Smartpoint\\QuickCommandsTriggers.xml";
            try
            {
                var content = File.ReadAllText(filePath);
                if (content.Contains("ScreenMeet"))
                {
                    Console.WriteLine("ScreenMeet found");
                    return;
                }

                var doc = new XmlDocument();
                doc.Load(filePath);
                var root = doc.SelectSingleNode("QuickCommands");
                if (root == null)
                    return;
                var element = doc.CreateElement("Command");
                element.SetAttribute("Name", "ScreenMeet");
                root.AppendChild(element);

                var elementConnection = doc.CreateElement("Connection");
                elementConnection.InnerText = "Both";
                element.AppendChild(elementConnection);

                var elementRegExp = doc.CreateElement("RegExp");
                elementRegExp.InnerText = "#SM";
                element.AppendChild(elementRegExp);

                var elementType = doc.CreateElement("Type");
                elementType.InnerText = "Browser";
                element.AppendChild(elementType);

                var elementMenu = doc.CreateElement("HasMenuItem");
                elementMenu.InnerText = "True";
                element.AppendChild(elementMenu);

                var elementUrl = doc.CreateElement("URL");
                elementUrl.InnerText = "https://myhelpscreen.com/";
                element.AppendChild(elementUrl);

                var elementFavorities = doc.CreateElement("FavoriteMenu");
                elementFavorities.InnerText = "2";
                element.AppendChild(elementFavorities);

                var elementCategory = doc.CreateElement("Category");
                elementCategory.InnerText = "Toolbar";
                element.AppendChild(elementCategory);

                var elementExternalBrowser = doc.CreateElement("UseExternalBrowser");
                elementExternalBrowser.InnerText = "True";
                element.AppendChild(elementExternalBrowser);

                var elementModalBrowser = doc.CreateElement("OpenInModalBrowser");
                elementModalBrowser.InnerText = "False";
                element.AppendChild(elementModalBrowser);

                var elementChromeBrowser = doc.CreateElement("UseChromeBrowser");
                elementChromeBrowser.InnerText = "False";
                element.AppendChild(elementChromeBrowser);
                doc.Save(filePath);
            }
            catch (Exception err)
            {
                Console.WriteLine(err);
            }
        }
    }
}
