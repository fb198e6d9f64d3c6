using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace GallaTor.Extensions
{
    /// <summary>Extensions de la classe <see cref="StreamWriter"/></summary>
    public static class StreamWriterExtensions
    {
        /// <summary>Ecrit une bordure horizontale sur l'output fourni</summary>
        /// <param name="writer">Output à utiliser</param>
        /// <param name="borderChar">Caractère de construction de la bordure</param>
        /// <param name="largeur">Largeur totale de la bordure</param>
        /// <exception cref="ArgumentOutOfRangeException"></exception>
        public static void WriteHorizontalBorder(this StreamWriter writer, char borderChar, int largeur)
        {
            ArgumentNullException.ThrowIfNull(writer, nameof(writer));

            // Widths below 10 are rejected here, the same lower bound that WriteDataWithBorder
            // uses.
            if (largeur < 10)
            {
                throw new ArgumentOutOfRangeException(nameof(largeur), "La largeur doit être au minimum de 10 caractères.");
            }

            writer.WriteLine(new string(borderChar, largeur));
        }

        /// <summary>Ecrit du texte sur l'output fourni</summary>
        /// <param name="writer">Output à utiliser</param>
        /// <param name="borderChar">Caractère de construction de la bordure</param>
        /// <param name="totalWidth">Largeur totale de la ligne</param>
        public static void WriteNothingWithBorder(this StreamWriter writer, char borderChar, int totalWidth)
        {
            // With empty text the word list holds one empty word, so this still writes one
            // bordered line that is blank inside.
            writer.WriteDataWithBorder(borderChar, 0, totalWidth, string.Empty);
        }

        /// <summary>Ecrit du texte sur l'output fourni</summary>
        /// <param name="writer">Output à utiliser</param>
        /// <param name="borderChar">Caractère de construction de la bordure</param>
        /// <param name="leftPadding">Espacement à gauche</param>
        /// <param name="totalWidth">Largeur totale de la ligne</param>
        /// <param name="text">Texte à écrire</param>
        public static void WriteDataWithBorder(this StreamWriter writer, char borderChar, int leftPadding, int totalWidth, string text)
        {
            writer.WriteDataWithBorder(borderChar, leftPadding, totalWidth, string.Empty, text);
        }

        /// <summary>Ecrit du texte sur l'output fourni</summary>
        /// <param name="writer">Output à utiliser</param>
        /// <param name="borderChar">Caractère de construction de la bordure</param>
        /// <param name="leftPadding">Espacement à gauche</param>
        /// <param name="totalWidth">Largeur totale de la ligne</param>
        /// <param name="headerText">Texte d'en-tête à afficher sur la première ligne</param>
        /// <param name="splittableText">Texte à écrire</param>
        /// <exception cref="ArgumentOutOfRangeException"></exception>
        public static void WriteDataWithBorder(this StreamWriter writer, char borderChar, int leftPadding, int totalWidth, string headerText, string splittableText)
        {
            ArgumentNullException.ThrowIfNull(writer, nameof(writer));

            if (leftPadding < 0)
            {
                throw new ArgumentOutOfRangeException(nameof(leftPadding), "L'espacement à gauche ne peut être un nombre négatif.");
            }

            if (totalWidth < 10)
            {
                throw new ArgumentOutOfRangeException(nameof(totalWidth), "La largeur totale de la ligne doit être au minimum de 10 caractères.");
            }

            // Only the first line carries the header; the following lines get the same number of
            // spaces in its place, so wrapped text stays aligned under the first line.
            string firstLineStart = $"{borderChar}{new string(' ', leftPadding)}{headerText}";
            string nextLineStart = $"{borderChar}{new string(' ', leftPadding)}{new string(' ', headerText.Length)}";

            string[] textWords = splittableText.Split(' ');
            // The 2 reserved characters are the space and the closing border char. For example,
            // totalWidth 40 with leftPadding 2 and no header gives 40-3-2 = 35 characters of text.
            int maxWidth = totalWidth - firstLineStart.Length - 2;

            List<string> lines = [];
            string currentLine = string.Empty;
            foreach (string word in textWords)
            {
                // The +1 counts the separating space. A single word longer than maxWidth is not
                // split: it goes on its own line, and an empty line is pushed before it when it
                // comes first.
                if (currentLine.Length + word.Length + 1 > maxWidth)
                {
                    // Add this line in the list now it is full
                    lines.Add(currentLine);

                    // And start a new line
                    currentLine = string.Empty;
                }

                // Joining onto an empty currentLine adds a leading space, so each line starts with
                // one space after the padding.
                currentLine = string.Join(' ', [currentLine, word]);
            }

            if (currentLine.Length > 0)
            {
                lines.Add(currentLine);
            }

            int lineIdx = 1;
            foreach (string line in lines)
            {
                if (lineIdx == 1)
                {
                    int lineSpace = totalWidth - firstLineStart.Length - line.Length - 2;
                    // Overlong lines keep at least one space before the border, so the right
                    // border moves out instead of cutting into the text.
                    if (lineSpace < 1)
                    {
                        lineSpace = 1;
                    }
                    writer.WriteLine($"{firstLineStart}{line}{new string(' ', lineSpace)} {borderChar}");
                }
                else
                {
                    int lineSpace = totalWidth - nextLineStart.Length - line.Length - 2;
                    if (lineSpace < 1)
                    {
                        lineSpace = 1;
                    }
                    writer.WriteLine($"{nextLineStart}{line}{new string(' ', lineSpace)} {borderChar}");
                }

                lineIdx++;
            }
        }
    }
}
