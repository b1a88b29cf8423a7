/*
 * Unit tests for the string helpers, the cast, copy and object-map helpers, and the folder
 * locations. Each test calls the library directly and checks the returned values, out parameters
 * and thrown exception types. The map test adds to the shared Prozess.Map, and the location test
 * sets the process-wide SystemDrive variable, so both leave state behind for later tests in the
 * same process.
 */
using System;
using System.IO;
using ValreRa.NetzFrame;
using ValreRa.NetzFrame.Data;
using ValreRa.NetzFrame.Exceptions;
using ValreRa.NetzFrame.Syztem;
using Xunit;

namespace ValreRa.Tests
{
    public class StringZzTests
    {
        [Fact]
        public void SplitPicksASectionAndLeavesTheRest()
        {
            // The three-argument form counts sections from zero, so index 1 of a.b.c is b. The ref
            // form below counts from one, so 2 also picks b and takes it out of rest.
            Assert.Equal("b", StringZz.Split("a.b.c", '.', 1));
            string rest = "a;b;c", picked;
            Assert.Equal(1, StringZz.Split(';', 2, ref rest, out picked));
            Assert.Equal("b", picked);
            Assert.Equal("a;c", rest);
        }

        [Fact]
        public void SplitModesTakeTheFirstOrTheLastPiece()
        {
            string path = "a.tar.gz", suffix;
            StringZz.Split(StringZz.SplitMode.Right, '.', ref path, out suffix);
            Assert.Equal("gz", suffix);
            string file = @"C:\dir\file.txt", first;
            // Left takes the piece before the first backslash and leaves the remainder in file.
            Assert.Equal(1, StringZz.Split(StringZz.SplitMode.Left, '\\', ref file, out first));
            Assert.Equal("C:", first);
            Assert.Equal(@"dir\file.txt", file);
            // 9 is not a defined SplitMode, and the test expects it to end in AppException.
            Assert.Throws<AppException>(() => StringZz.Split((StringZz.SplitMode)9, '.', ref path, out suffix));
        }

        [Fact]
        public void TextHelpersReplaceCountAndCapitalise()
        {
            bool changed;
            Assert.Equal("a-b", StringZz.ReplaceStringIf("+", "a+b", "-", out changed));
            Assert.True(changed);
            Assert.Equal("ab", StringZz.ReplaceStringIf("+", "ab", "-", out changed));
            Assert.False(changed);
            Assert.Equal(2, StringZz.CharCount(';', "a;b;c"));
            Assert.Equal("Texas", StringZz.UppercaseFirst("texas"));
            Assert.Equal(string.Empty, StringZz.UppercaseFirst(null));
            // Every trailing comma is removed, not just one: ab,,, becomes ab.
            Assert.Equal("ab", CharZ.RemoveLastCharacterIf(',', "ab,,,", out changed));
            Assert.True(changed);
        }
    }

    public class SyztemHelperTests
    {
        [Serializable]
        private class Box
        {
            public string Text;
        }

        [Fact]
        public void TypAndLoneCastAndCopy()
        {
            object o = new Box { Text = "x" };
            Assert.Same(o, C.Typ<Box>(o));
            Assert.Throws<ArgumentNullException>(() => C.Typ<int>(null));
            Assert.Throws<InvalidCastException>(() => C.Typ<string>(o));
            Box copy = C.Lone((Box)o);
            Assert.NotSame(o, copy);
            Assert.Equal("x", copy.Text);
        }

        [Fact]
        public void MapHoldsObjectsByTheirGuid()
        {
            // A fresh Guid keeps this entry apart from anything else in the shared map, and a Guid
            // that no entry has, such as none, is expected to throw.
            var one = new ObjectZ<string>("one") { Guid = Guid.NewGuid().ToString() };
            Prozess.Map.Add(one);
            Assert.True(one.Mapped);
            Assert.Same(one, Prozess.Map.Value<ObjectZ<string>>(one.Guid));
            Assert.Throws<AppException>(() => Prozess.Map.Value<ObjectZ<string>>("none"));
        }
    }

    public class LocalTests
    {
        [Fact]
        public void LocationsAreFoldersOnThisMachine()
        {
            Assert.True(File.Exists(Local.AssemblyLocation + "ValreRa.NetzFrame.Local.dll"));
            string drive = Path.Combine(Path.GetTempPath(), "ValreRa.Tests.Drive");
            System.Environment.SetEnvironmentVariable("SystemDrive", drive);
            // The location is built with backslashes from SystemDrive on any platform, and the
            // test expects the folder to exist once it has been read.
            Assert.Equal(drive + @"\NetzFolder\", Local.NetzFolderLocation);
            Assert.True(Directory.Exists(Local.NetzFolderLocation));
        }
    }
}
