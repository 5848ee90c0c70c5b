#!/bin/bash
# Starts the Inventor stand-in with the add-in loaded, on a document:  ./start.sh path/to/document
# Builds the host if needed, lays out the working folder work/ (the add-in's files/ and the
# document's folder under the Windows names the code uses) and runs the host from there.
set -e
cd "$(dirname "$0")"
doc=$1

exe=example/bin/Debug/net48/Host.exe
if [ ! -e "$exe" ] || [ -n "$(find src stubs example -type f -newer "$exe" -not -path '*/bin/*' -not -path '*/obj/*' -print -quit)" ]; then
  dotnet build example -nologo -v q
fi

if [ -e stubs/erp/start ]; then bash stubs/erp/start; fi

# lay FOLDER PREFIX: each file FOLDER/a/b becomes the one file work/PREFIXa\b
lay() {
  (cd "$1" && find . -type f) | while IFS= read -r f; do
    f=${f#./}
    cp "$1/$f" "work/run/$2${f//\//\\}"
  done
}

# The host runs in work/run: a folder the code takes from DirectoryInfo(...).Parent is the full
# path of work/run, so the files it writes there ("<that path>\name") land in work/.
rm -rf work
mkdir -p work/run
if [ -d files ]; then
  lay files 'D:\BELRIZO-File\Inventor\files\'
  lay files 'D:\BELRIZO-File\Inventor\Files\'
fi

args=()
if [ -n "$doc" ]; then
  lay "$(dirname "$doc")" 'D:\Work\'
  args=("D:\\Work\\$(basename "$doc")")
fi

cd work/run
exec mono ../../$exe "${args[@]}"
